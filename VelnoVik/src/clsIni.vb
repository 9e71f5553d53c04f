Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports System.Text
Imports System.IO
Imports System.Security.Cryptography
Imports System.Security.Cryptography.CryptoStream


''' <summary>
''' Entries live in Ini from 1 to count, with one cursor, gCurrent, that read, ReadPrev, Find,
''' FindSection, Add, Update and Delete all move or use. Call order therefore matters: Update and
''' Delete act on whatever entry the last search left under the cursor. CNN items are decrypted by
''' Find and encrypted by Change and Save.
''' </summary>
Public Class clsIni
    ''' <summary>
    ''' Each key line becomes one entry and carries the name of its section; a [Section] header line
    ''' yields no entry of its own.
    ''' </summary>
    Public Structure stIniValue
        Dim Section As String
        Dim Item As String
        Dim Data As String
    End Structure
    ''' <summary>
    ''' This is the number of entries in use, in slots 1 to count. Slots past count may still hold
    ''' old data but are ignored.
    ''' </summary>
    Public count As Integer
    ''' <summary>
    ''' read and ReadPrev step this cursor. Find and FindSection leave it on their hit, Add on the
    ''' new entry, and Update writes through it.
    ''' </summary>
    Public gCurrent As Integer
    Public gCurrentIni As String
    Public gInitialize As Boolean
    Public Ini(3000) As stIniValue
    ''' <summary>
    ''' Together with NoEncrypt, this decides whether EncryptPW changes a CNN value. NoEncrypt is
    ''' set only by LoadFile, from MELLAFEN NO_ENCRYPT=TRUE.
    ''' </summary>
    Public Encrypt As Boolean = True
    Public NoEncrypt As Boolean = False
    ''' <summary>
    ''' This key text goes to clsEncryption from EncryptPW and DecryptPW; GetKey turns it into the
    ''' TripleDES key bytes.
    ''' </summary>
    Dim eKey As String = "PLACEHOLDER_KEY"

    ''' <summary>
    ''' Reads the file one line at a time into slots from 1 upward and returns True on success.
    ''' count is not cleared first, so a second load overwrites the slots and resets count to the
    ''' new total.
    ''' </summary>
    Public Function LoadFile(pFileName As String, Optional Create As Boolean = False) As Boolean
        On Error GoTo L1

        Dim tempstring As String, tempsection As String, tempnum As Integer, i As Integer


        ' The token is replaced by the WinDir_Get result, which already ends in "\". Example: with
        ' SystemRoot set to C:\WINDOWS, "<WinDir>a.ini" becomes "C:\WINDOWS\a.ini".
        i = InStr(pFileName, "<WinDir>")
        If i > 0 Then
            pFileName = Replace(pFileName, "<WinDir>", WinDir_Get)
        End If

        gCurrentIni = pFileName


        ' Only the open is routed to L0, so an error at this point takes the create path. Errors
        ' while reading go to L1, which closes file 99 and returns False.
        On Error GoTo L0
        FileOpen(99, pFileName, OpenMode.Input)

        On Error GoTo L1

        tempsection = ""

        tempnum = 0

        Do Until EOF(99)

            tempstring = LineInput(99)

            ' Blank lines produce no entry, so Save never writes them back.
            If tempstring = "" Then
                Continue Do
            End If

            ' The first and last characters are stripped, so "[Main]" gives "Main"; a trailing
            ' space after the bracket would leave "Main]".
            If Left(tempstring, 1) = "[" Then
                tempsection = Mid(tempstring, 2, Len(tempstring) - 2)
            Else
                ' The line splits at its first "=", so "CNN=a=b" gives Item "CNN" and Data "a=b".
                ' A line with no "=" becomes an item with empty Data.
                i = InStr(tempstring, "=")

                tempnum = tempnum + 1


                Ini(tempnum).Section = tempsection
                If i > 0 Then

                    Ini(tempnum).Item = Mid(tempstring, 1, i - 1)
                    Ini(tempnum).Data = Mid(tempstring, i + 1, Len(tempstring) - i)
                Else
                    Ini(tempnum).Item = tempstring
                    Ini(tempnum).Data = ""
                End If
            End If

            ' This test also runs after a header line, against the previous entry. The match is
            ' exact and case-sensitive, so "true" does not switch encryption off.
            If tempsection = "MELLAFEN" And _
              Ini(tempnum).Item = "NO_ENCRYPT" And _
              Ini(tempnum).Data = "TRUE" Then
                NoEncrypt = True
            End If

        Loop

        ' read adds one before reading, so after a load the first read returns entry 2, while
        ' ReadPrev returns entry 1.
        gCurrent = 1

        count = tempnum

        LoadFile = True
        gInitialize = True
        FileClose(99)
        Exit Function

' With Create, Save writes any entries already loaded to the new path, the append makes sure the
' file exists, and Resume retries the FileOpen. Without Create, execution runs on into L1.
L0:
        If Create Then
            Save(pFileName)
            File.AppendAllText(pFileName, "") 'Save writes nothing while no entry is loaded
            Resume
        Else
            LoadFile = False
        End If
L1:
        FileClose(99)

    End Function
    ''' <summary>
    ''' Steps the cursor forward and returns that entry. Past the last entry it keeps gCurrent at
    ''' count and returns an empty stIniValue, as it also does when nothing is loaded.
    ''' </summary>
    Public Function read() As stIniValue
        On Error GoTo L0


        If gInitialize = False Then
            MsgBox("No File Loaded")
            Exit Function
        End If


        gCurrent = gCurrent + 1

        If gCurrent > count Then
            gCurrent = count
            Exit Function
        End If

        read = Ini(gCurrent)
        Exit Function

' If the error dialog sets flgRetry, the failed statement runs again; otherwise ExitThread ends
' this thread's message loop. The other handlers in this class follow the same pattern.
L0:
        cFrmBTErr.pProc = "clsIni:read"
        cFrmBTErr.ErrorEvent("", 6, "", "", "", 0, "")
        If cFrmBTErr.flgRetry Then
            Resume
        End If
        System.Windows.Forms.Application.ExitThread()

    End Function
    ''' <summary>
    ''' Steps the cursor back but never below 1, so repeated calls at the start keep returning entry
    ''' 1.
    ''' </summary>
    Public Function ReadPrev() As stIniValue
        On Error GoTo L0


        If gInitialize = False Then
            MsgBox("Nofile Loaded")
            Exit Function
        End If


        gCurrent = gCurrent - 1

        If gCurrent < 1 Then
            gCurrent = 1
        End If

        ReadPrev = Ini(gCurrent)
        Exit Function

L0:
        cFrmBTErr.pProc = "clsIni:read"
        cFrmBTErr.ErrorEvent("", 6, "", "", "", 0, "")
        If cFrmBTErr.flgRetry Then
            Resume
        End If
        System.Windows.Forms.Application.ExitThread()

    End Function

    ''' <summary>
    ''' Environ returns an empty string for an unset variable, which makes the result just "\" and
    ''' selects SystemRoot instead. Both forms end in a backslash.
    ''' </summary>
    Public Function WinDir_Get() As String

        WinDir_Get = Environ("winbootdir") & "\"

        If WinDir_Get = "\" Then
            WinDir_Get = Environ("SystemRoot") & "\"
        End If

    End Function
    ''' <summary>
    ''' Inserts after the end of the run of entries that begins at the section's first entry, or
    ''' appends when the section is absent. Example: with 1 A/x, 2 A/y, 3 B/z, calling
    ''' Add("A","w","1") stops the scan at 3, shifts B/z to slot 4, and writes A/w into slot 3.
    ''' </summary>
    Public Sub Add(pSection As String, pItem As String, pData As String)
        On Error GoTo L0

        Dim tempnum As Integer

        ' Find returns "NOT FOUND" for a missing item, so that marker is never stored as data.
        If pData = "NOT FOUND" Then
            Exit Sub
        End If

        ' With pContinue False the search starts at entry 1, and on a hit gCurrent is left on that
        ' section's first entry.
        If FindSection(pSection, False) = False Then
            gCurrent = count + 1
        End If


        Do Until gCurrent > count
            If Ini(gCurrent).Section <> pSection Then
                Exit Do
            End If
            gCurrent = gCurrent + 1
        Loop


        If gCurrent <= count Then

            ' Copying runs from the end downward so that each slot is moved before it is
            ' overwritten.
            For tempnum = count To gCurrent Step -1

                Ini(tempnum + 1).Item = Ini(tempnum).Item
                Ini(tempnum + 1).Section = Ini(tempnum).Section
                Ini(tempnum + 1).Data = Ini(tempnum).Data

            Next
            count += 1
        Else
            count += 1

            gCurrent = count
        End If


        Ini(gCurrent).Section = pSection
        Ini(gCurrent).Item = pItem
        Ini(gCurrent).Data = pData
        Exit Sub

L0:
        cFrmBTErr.pProc = "clsIni:read"
        cFrmBTErr.ErrorEvent("", 6, "", "", "", 0, "")
        If cFrmBTErr.flgRetry Then
            Resume
        End If
        System.Windows.Forms.Application.ExitThread()
        Exit Sub
    End Sub
    ''' <summary>
    ''' A linear search from entry 1, or from the entry after the cursor when pContinue is True. A
    ''' pSection of "" matches any section. On a miss, gCurrent stays where the search began.
    ''' </summary>
    Public Function Find(pSection As String, pItem As String, Optional pDefault As String = "", Optional pContinue As Boolean = False) As String

        On Error GoTo L0

        Dim i As Integer

        If pContinue = False Then
            gCurrent = 1
        Else
            gCurrent = gCurrent + 1
        End If

        For i = gCurrent To count
            If (pSection = Ini(i).Section Or pSection = "") Then
                If pItem = Ini(i).Item Then

                    Find = Ini(i).Data

                    ' The decrypted text replaces the stored CNN data. Save encrypts it again, and
                    ' a repeated Find returns it unchanged because DecryptPW only acts on a "$$"
                    ' value.
                    If pItem = "CNN" Then

                        Ini(i).Data = Me.DecryptPW(Ini(i).Data)
                        Find = Ini(i).Data

                    End If

                    gCurrent = i
                    Exit Function

                End If
            End If
        Next


        ' Find has not been assigned on a miss, so only pDefault decides here: Find("A","q","x")
        ' gives "x", while Find("A","q") gives "NOT FOUND".
        If pDefault <> "" And Find = "" Then

            Find = pDefault
        Else
            Find = "NOT FOUND"
        End If

        Exit Function
L0:
        cFrmBTErr.pProc = "clsIni:Find"
        cFrmBTErr.ErrorEvent("", 6, "", "", "", 0, "")
        If cFrmBTErr.flgRetry Then
            Resume
        End If
        System.Windows.Forms.Application.ExitThread()

    End Function
    ''' <summary>
    ''' Returns True and sets gCurrent to the first matching entry. With the default pContinue the
    ''' search starts at gCurrent itself, so repeated calls return the same entry. On a miss it
    ''' returns False and leaves gCurrent as it was.
    ''' </summary>
    Public Function FindSection(pSection As String, Optional pContinue As Boolean = True) As Boolean
        Dim i As Integer

        On Error GoTo L0

        If pContinue = False Then
            gCurrent = 1
        End If


        For i = gCurrent To count
            If pSection = Ini(i).Section Then
                FindSection = True
                gCurrent = i
                Exit Function
            End If
        Next

        Exit Function

L0:
        cFrmBTErr.pProc = "clsIni:FindSection"
        cFrmBTErr.ErrorEvent("", 6, "", "", "", 0, "")
        If cFrmBTErr.flgRetry Then
            Resume
        End If
        System.Windows.Forms.Application.ExitThread()
    End Function

    ''' <summary>
    ''' Rebuilds the whole file from entries 1 to count. Nothing is written when count is 0 or every
    ''' entry is blank.
    ''' </summary>
    Public Sub Save(Optional pFileName As String = "")
        Dim i As Integer
        Dim tempsection, textstring As String
        Dim dataitemP As Boolean = False
        Dim changeP As Boolean = False

        On Error GoTo L0


        If count <= 0 Then
            Exit Sub
        End If


        If pFileName = "" Then
            pFileName = gCurrentIni
        End If

        For i = 1 To count
            If Trim(Ini(i).Data) <> "" Or Trim(Ini(i).Item) <> "" Or Trim(Ini(i).Section) <> "" Then
                dataitemP = True
                Exit For
            End If
        Next
        If dataitemP = False Then
            Exit Sub
        End If

        For i = 1 To count
            ' A header is written only when the section changes from the previous entry, so a
            ' section split into two runs gets two headers.
            If tempsection <> Ini(i).Section Then
                If Ini(i).Section <> "" Then
                    textstring &= "[" & Trim(Ini(i).Section) & "]" & vbCrLf
                    tempsection = Ini(i).Section
                End If
            End If
            ' The encryption happens in place in Ini, so after Save the stored CNN value is in its
            ' "$$" form until the next Find decrypts it.
            If Ini(i).Item = "CNN" Then
                Ini(i).Data = EncryptPW(Ini(i).Data)

            End If
            ' Entries blanked by Delete write no text but still get a line break; LoadFile skips
            ' the resulting blank lines.
            If (Ini(i).Item <> "" Or Ini(i).Data <> "") Then
                textstring &= Ini(i).Item & "=" & Ini(i).Data
            End If
            If (i < count) Then
                textstring &= vbCrLf
            End If

        Next
        If Len(Trim(textstring)) > 0 Then
            Dim destArray() As Byte = StringToArray(Trim(textstring))
            ' UBound gives the last index, which is why the write below uses size + 1.
            Dim size As Long = UBound(destArray)
            Dim fs As FileStream
            If System.IO.File.Exists(pFileName) Then
                ' Truncate empties the existing file and keeps it. A new file gets a CACLS call
                ' that adds change access for Users; Shell does not wait for it to finish.
                fs = New FileStream(pFileName, FileMode.Truncate)
            Else
                fs = New FileStream(pFileName, FileMode.Create)
                Shell("CACLS """ & pFileName & """ /t /e /g Users:C", AppWinStyle.MinimizedFocus)
            End If


            fs.Write(destArray, 0, size + 1)
            fs.Close()

        End If


        Exit Sub
L0:
        cFrmBTErr.ErrorEvent("", 6, "", "", "", 0, "")
        If cFrmBTErr.flgRetry Then
            Resume
        End If
        System.Windows.Forms.Application.ExitThread()
    End Sub
    Public Function StringToArray(vString As String) As Byte()

        Return System.Text.Encoding.Default.GetBytes(vString) 'the code page that LoadFile's LineInput reads

    End Function
    Public Function ArrayToString(vArray() As Byte) As String

        Return System.Text.Encoding.ASCII.GetString(vArray)

    End Function
    ''' <summary>
    ''' No lookup and no encryption happen here. The caller must first position gCurrent, as Change
    ''' does through Find, and must encrypt a CNN value itself.
    ''' </summary>
    Public Sub Update(pData As String)

        On Error GoTo L0

        Ini(gCurrent).Data = pData

        Exit Sub
L0:
        cFrmBTErr.pProc = "clsIni:Update"
        cFrmBTErr.ErrorEvent("", 6, "", "", "", 0, "")
        If cFrmBTErr.flgRetry Then
            Resume
        End If
        System.Windows.Forms.Application.ExitThread()
    End Sub
    ''' <summary>
    ''' With a section and item, this removes the found entry. With a section only, it removes that
    ''' section's first entry and blanks the rest of it. With neither, it removes the entry at the
    ''' cursor.
    ''' </summary>
    Public Function Delete(Optional pSection As String = "", Optional pItem As String = "") As Boolean

        Dim tempnum As Integer

        On Error GoTo L0

        Delete = False

        If pSection <> "" Then
            If pItem <> "" Then
                If Find(pSection, pItem) = "NOT FOUND" Then
                    Exit Function
                End If
            Else
                If FindSection(pSection, False) = False Then
                    Exit Function
                End If

            End If
        End If


        ' The shift starts one past the cursor, so the entry at the cursor is overwritten by the
        ' one after it. Example: with 1 A/x, 2 A/y, 3 B/z, calling Delete("A") shifts to A/y, B/z,
        ' and count becomes 2.
        gCurrent = gCurrent + 1

        For tempnum = gCurrent To count

            Ini(tempnum - 1).Item = Ini(tempnum).Item
            Ini(tempnum - 1).Section = Ini(tempnum).Section
            Ini(tempnum - 1).Data = Ini(tempnum).Data

        Next
        Ini(count).Item = ""
        Ini(count).Section = ""
        Ini(count).Data = ""

        count = count - 1

        If pItem = "" Then
            ' The section's remaining entries are blanked but stay within 1 to count. In the
            ' example above, slot 1 becomes blank and B/z stays in slot 2. When pSection is also
            ' "", every entry with no section is blanked.
            For tempnum = 0 To count
                If Ini(tempnum).Section = pSection Then

                    Ini(tempnum).Section = ""
                    Ini(tempnum).Item = ""
                    Ini(tempnum).Data = ""
                End If
            Next
        End If


        Delete = True

        Exit Function
L0:
        cFrmBTErr.pProc = "clsIni:Delete"
        cFrmBTErr.ErrorEvent("", 6, "", "", "", 0, "")
        If cFrmBTErr.flgRetry Then
            Resume
        End If
        System.Windows.Forms.Application.ExitThread()

    End Function

    ''' <summary>
    ''' Only count and slot 1 are reset; the other slots keep their old values outside the range,
    ''' and Add overwrites them.
    ''' </summary>
    Public Sub clear()

        On Error GoTo L0

        count = 0
        Ini(1).Section = ""
        Ini(1).Item = ""
        Ini(1).Data = ""

        Exit Sub

L0:
        cFrmBTErr.pProc = "clsIni:Delete"
        cFrmBTErr.ErrorEvent("", 6, "", "", "", 0, "")
        If cFrmBTErr.flgRetry Then
            Resume
        End If
        System.Windows.Forms.Application.ExitThread()
    End Sub

    ''' <summary>
    ''' Updates the item when Find locates it and adds it otherwise. A CNN value is encrypted before
    ''' storing, so the later Save leaves its "$$" form as it is.
    ''' </summary>
    Public Sub Change(pSection As String, pItem As String, pData As String)

        On Error GoTo L0

        If pData = "NOT FOUND" Then
            Exit Sub
        End If
        If pItem = "CNN" Then
            pData = EncryptPW(pData)
        End If
        If Find(pSection, pItem) = "NOT FOUND" Then
            Add(pSection, pItem, pData)
        Else
            Update(pData)
        End If

        Exit Sub

L0:
        cFrmBTErr.pProc = "clsIni:Delete"
        cFrmBTErr.ErrorEvent("", 6, "", "", "", 0, "")
        If cFrmBTErr.flgRetry Then
            Resume
        End If
        System.Windows.Forms.Application.ExitThread()
    End Sub

    ''' <summary>
    ''' Encrypts only the text between the first "Password=" and the next ";" or the end, and marks
    ''' it with "$$". The match is case-sensitive. A value already starting with "$$" is left alone,
    ''' so encrypting twice does no harm.
    ''' </summary>
    Private Function EncryptPW(pCNN As String) As String
        If Encrypt = False Or NoEncrypt = True Or pCNN.IndexOf("Password=") = -1 Then
            Return pCNN
        End If

        EncryptPW = pCNN

        Dim pwStart As Integer = 0
        Dim pwEnd As Integer = 0
        Dim pwSt As String = ""
        Dim tripleDES As New clsEncryption()
        Dim Connect(1) As String
        ' IndexOf counts from 0 and Mid from 1. For "Server=s;Password=abc;Database=d", pwStart is
        ' 18 and pwEnd becomes 22, which gives "Server=s;Password=", then "abc", then
        ' ";Database=d".
        pwStart = pCNN.IndexOf("Password=") + 9
        pwEnd = pCNN.IndexOf(";", pwStart)
        If pwEnd = -1 Then pwEnd = pCNN.Length
        pwEnd += 1

        Connect(0) = Mid(pCNN, 1, pwStart)
        Connect(1) = Mid(pCNN, pwEnd)
        pwSt = Mid(pCNN, pwStart + 1, pwEnd - pwStart - 1)
        If Mid(pwSt, 1, 2) <> "$$" Then
            Encrypt = True
            pwSt = tripleDES.EncryptStr(pwSt, eKey)
            EncryptPW = Connect(0) & "$$" & pwSt & Connect(1)
        End If
    End Function
    ''' <summary>
    ''' The reverse of EncryptPW: it strips "$$" and decrypts the rest. If the slicing throws, the
    ''' input is returned unchanged. DecryptStr catches its own errors and returns "", so bad cipher
    ''' text leaves an empty password.
    ''' </summary>
    Private Function DecryptPW(pCNN As String) As String
        DecryptPW = pCNN

        Dim pwEnd As Integer = 0
        Dim pwStart As Integer = 0
        Dim pwSt As String = ""
        Dim tripleDES As New clsEncryption()
        Dim Connect(1) As String
        Try
            pwStart = pCNN.IndexOf("Password=") + 9
            pwEnd = pCNN.IndexOf(";", pwStart)
            If pwEnd = -1 Then pwEnd = pCNN.Length
            pwEnd += 1

            Connect(0) = Mid(pCNN, 1, pwStart)
            Connect(1) = Mid(pCNN, pwEnd)
            pwSt = Mid(pCNN, pwStart + 1, pwEnd - pwStart - 1)
            If Mid(pwSt, 1, 2) = "$$" Then
                Encrypt = True
                pwSt = tripleDES.DecryptStr(Mid(pwSt, 3), eKey)
                DecryptPW = Connect(0) & pwSt & Connect(1)
            End If
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Missing arguments are taken from the current entry, and the search starts after the cursor.
    ''' It therefore returns the next entry with the same section and item, or "NOT FOUND".
    ''' </summary>
    Public Function ReadEqual(Optional pSection As String = "", Optional pItem As String = "") As String
        On Error GoTo L0

        If gInitialize = False Then
            MsgBox("No File Loaded")
            Exit Function
        End If

        If pSection = "" Then
            pSection = Ini(gCurrent).Section
        End If

        If pItem = "" Then
            pItem = Ini(gCurrent).Item
        End If


        ReadEqual = Find(pSection, pItem, , True)

        Exit Function

L0:
        cFrmBTErr.pProc = "clsIni:ReadEqual"
        cFrmBTErr.ErrorEvent("", 6, "", "", "", 0, "")
        If cFrmBTErr.flgRetry Then
            Resume
        End If
        System.Windows.Forms.Application.ExitThread()

    End Function


    ''' <summary>
    ''' Writes a batch file into pAppDataDir that deletes Mellafen.ini from pWinDir, runs it through
    ''' the shell, waits for it, then removes it. Both paths are joined without a separator, so each
    ''' must end in one. A failure to start the batch file is ignored; other file errors are shown
    ''' in a message box.
    ''' </summary>
    Public Sub RemoveWindowsINI(pWinDir As String, pAppDataDir As String)
        Dim sContent As String = "del """ & pWinDir & "Mellafen.ini""" & vbNewLine & vbNewLine & "exit",
            sFile As String = "remINI.bat",
            sFileFullName As String = pAppDataDir & sFile
        Try
            If File.Exists(sFileFullName) = True Then
                File.Delete(sFileFullName)
            End If

            File.WriteAllText(sFileFullName, sContent)

            Dim oProcessStartInfo As New ProcessStartInfo()
            With oProcessStartInfo
                .UseShellExecute = True
                .WorkingDirectory = pAppDataDir
                .FileName = sFile
            End With

            Try
                Dim oProcess As Process = Process.Start(oProcessStartInfo)
                oProcess.WaitForExit()
            Catch ex As Exception
            End Try
            File.Delete(sFileFullName)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

End Class

''' <summary>
''' Wraps TripleDES with a fixed IV, working on UTF-8 text. EncryptStr and DecryptStr are a pair
''' that pass cipher text as Base64, while Encrypt and Decrypt pass raw bytes.
''' </summary>
Public Class clsEncryption
    ''' <summary>
    ''' This 24-byte default key is used when pKey is blank, and it also fills the unused key
    ''' positions in GetKey.
    ''' </summary>
    Private key() As Byte = {&H1, &H2, &H3, &H4, &H5, &H6, &H7, &H8, &H9, &HA, &HB, &HC, &HD, &HE, &HF, &H10, &H11, &H12, &H13, &H14, &H15, &H16, &H17, &H18}

    ''' <summary>
    ''' Eight bytes is the TripleDES block size. The IV is the same on every call, so Decrypt needs
    ''' no stored IV.
    ''' </summary>
    Private initVector() As Byte = {&H1, &H2, &H3, &H4, &H5, &H6, &H7, &H8}

    'Encrypt some text and return the encrypted bytes.
    Public Function Encrypt(ByVal plainText As String, Optional ByVal pKey As String = "") As Byte()
        Dim strKey As Byte()
        Dim transform As ICryptoTransform
        strKey = GetKey(pKey)

        Dim textConverter As New UTF8Encoding
        Dim inputInBytes() As Byte = textConverter.GetBytes(plainText)
        Dim des As New TripleDESCryptoServiceProvider

        transform = des.CreateEncryptor(strKey, initVector)
        Dim stream As New MemoryStream()
        Dim encStream As New CryptoStream(stream, transform, CryptoStreamMode.Write)
        encStream.Write(inputInBytes, 0, inputInBytes.Length)
        ' The last block, with its padding, is written only at this point, so the stream must not
        ' be read before it. The cipher text is a whole number of 8-byte blocks: 5 bytes of text
        ' give 8, and 8 bytes give 16.
        encStream.FlushFinalBlock()
        stream.Position = 0
        Dim returnVal(stream.Length - 1) As Byte
        stream.Read(returnVal, 0, stream.Length)
        encStream.Close()

        Return returnVal
    End Function

    'Encrypt some text and return it as a Base64 string.
    Public Function EncryptStr(ByVal plainText As String, Optional ByVal pKey As String = "") As String
        Dim strKey As Byte()
        Dim transform As ICryptoTransform
        EncryptStr = ""
        strKey = GetKey(pKey)

        Dim textConverter As New UTF8Encoding
        Dim inputInBytes() As Byte = textConverter.GetBytes(plainText)
        Dim des As New TripleDESCryptoServiceProvider

        transform = des.CreateEncryptor(strKey, initVector)
        Dim stream As New MemoryStream()
        Dim encStream As New CryptoStream(stream, transform, CryptoStreamMode.Write)
        encStream.Write(inputInBytes, 0, inputInBytes.Length)
        encStream.FlushFinalBlock()
        stream.Position = 0
        Dim returnVal(stream.Length - 1) As Byte
        stream.Read(returnVal, 0, stream.Length)
        encStream.Close()

        ' For example, 16 bytes of cipher text become 24 Base64 characters.
        EncryptStr = Convert.ToBase64String(returnVal)
    End Function


    'DeCrypt some text and return a string.
    Public Function Decrypt(ByVal inputInBytes() As Byte, Optional ByVal pKey As String = "") As String
        Dim strKey As Byte()
        Dim transform As ICryptoTransform
        strKey = GetKey(pKey)

        Dim textConverter As New UTF8Encoding
        Dim des As New TripleDESCryptoServiceProvider

        transform = des.CreateDecryptor(strKey, initVector)
        Dim stream As New MemoryStream()
        Dim encStream As New CryptoStream(stream, transform, CryptoStreamMode.Write)
        encStream.Write(inputInBytes, 0, inputInBytes.Length)
        ' Removing the padding happens here, and it throws on a wrong key or on input whose length
        ' is not a multiple of 8. Decrypt has no handler, so the error reaches the caller.
        encStream.FlushFinalBlock()
        stream.Position = 0
        Dim returnVal(stream.Length - 1) As Byte
        stream.Read(returnVal, 0, stream.Length)
        encStream.Close()
        Dim s As String
        Dim t As New System.Text.UTF8Encoding
        s = t.GetString(returnVal)
        Return s
    End Function

    'DeCrypt some text and return a string.
    Public Function DecryptStr(ByVal input As String, Optional ByVal pKey As String = "") As String
        Dim strKey As Byte()
        Dim transform As ICryptoTransform
        Dim inputInBytes() As Byte
        Dim s() As Byte

        DecryptStr = ""
        Try


            ' Blank input returns "" before any key or Base64 work is done.
            If Trim(input) = "" Then
                Exit Function
            End If

            strKey = GetKey(pKey)
            ' Invalid Base64 or a wrong key throws, and the catch below returns "".
            inputInBytes = Convert.FromBase64String(input)

            Dim textConverter As New UTF8Encoding
            Dim des As New TripleDESCryptoServiceProvider

            transform = des.CreateDecryptor(strKey, initVector)
            Dim stream As New MemoryStream()
            Dim encStream As New CryptoStream(stream, transform, CryptoStreamMode.Write)
            encStream.Write(inputInBytes, 0, inputInBytes.Length)
            encStream.FlushFinalBlock()
            stream.Position = 0

            ReDim s(stream.Length - 1)

            stream.Read(s, 0, stream.Length)
            encStream.Close()

            Dim t As New System.Text.UTF8Encoding
            DecryptStr = t.GetString(s)
        Catch ex As Exception

        End Try

    End Function

    'Hash the message with SHA-1.
    Public Function GetDigest(ByVal pMessage As String) As String
        ' Hashes the UTF-16 bytes of the text and returns 28 Base64 characters. GetDigest_SHA2
        ' uses UTF-8 and hex instead, so the two digests of one text are not comparable.
        Dim sha As New SHA1CryptoServiceProvider
        Dim enc As System.Text.Encoding
        Dim bytes() As Byte

        enc = System.Text.Encoding.Unicode

        ' Convert the message string to a byte array of Unicode characters.
        bytes = enc.GetBytes(pMessage)

        ' Compute hash.
        bytes = sha.ComputeHash(bytes)

        ' Return the hash as a Base64 string.
        Return Convert.ToBase64String(bytes)
    End Function


    'Hash the message with SHA-256.
    Public Function GetDigest_SHA2(ByVal pMessage As String) As String
        ' Returns 64 lowercase hex characters.
        Dim Hasher As New SHA256Managed
        Dim bytes() As Byte

        ' Convert the message string to a byte array of UTF-8 characters.
        bytes = System.Text.Encoding.UTF8.GetBytes(pMessage)

        ' Compute hash.
        bytes = Hasher.ComputeHash(bytes)

        ' Return the hash as a hex string.
        Return GetStringFromHash(bytes)
    End Function

    Private Shared Function GetStringFromHash(ByVal hash() As Byte) As String
        Dim result As New StringBuilder()
        For i As Integer = 0 To hash.Length - 1
            ' Each byte gives two digits; for example, &HAB gives "ab".
            result.Append(hash(i).ToString("X2").ToLower())
        Next
        Return result.ToString()
    End Function


    ''' <summary>
    ''' A trimmed key text shorter than 24 UTF-8 bytes is grown to 24, and each zero byte, whether
    ''' padding or in the text, takes the default key byte at that position. For example, "abc"
    ''' keeps its 3 bytes and gets default bytes 3 to 23. Text over 24 bytes is returned as it is,
    ''' and TripleDES accepts only 16 or 24 bytes.
    ''' </summary>
    Private Function GetKey(ByVal pKey As String) As Byte()
        Dim k() As Byte
        Dim i As Integer
        pKey = pKey.Trim

        If pKey <> "" Then

            k = System.Text.Encoding.UTF8.GetBytes(pKey)


            If k.Length < 24 Then

                ReDim Preserve k(23)

                For i = 0 To 23

                    If k(i) = 0 Then

                        k(i) = key(i)

                    End If

                Next
            End If

            Return k
        Else
            Return key
        End If


    End Function

End Class
