''' <summary>
''' Keeps an INI file in memory as a flat, 1-based array of section/item/data records and writes it
''' back in the same order. LoadFile parses a file into Ini(1..count), and Save rebuilds the text
''' from the array, opening a new [Section] header whenever the section changes between neighbouring
''' records. The search, edit and navigation methods share the gCurrent cursor, so Update, and
''' Delete without arguments, act on whichever record the last Find or FindSection left it on. Items
''' named CNN hold connection strings whose Password value is kept on disk encrypted behind a "$$"
''' marker: Find decrypts it in place, and Change and Save encrypt it. read, ReadPrev and ReadEqual
''' need a successful LoadFile first.
''' </summary>
Public Class clsIni
    ''' <summary>
    ''' Key passed to clsEncryption for both encrypting and decrypting CNN passwords.
    ''' </summary>
    Private eKey As String = "PLACEHOLDER_KEY"

    Public Structure stIniValue
        Dim Section As String
        Dim Item As String
        Dim Data As String
    End Structure

    ''' <summary>
    ''' Slots 0 to 3000. Records live in 1..count and slot 0 is never filled by LoadFile or Add, so
    ''' at most 3000 records fit.
    ''' </summary>
    Public Ini(3000) As stIniValue
    '
    Public count As Integer 'number of records in the array
    ''' <summary>
    ''' An index into Ini, not a count; every search and edit method reads or moves it.
    ''' </summary>
    Public gCurrent As Integer ' current record 
    Public gCurrentIni As String 'Name of last ini file loaded,  good for savings
    Public gInitialize As Boolean ' Is an ini file loaded?

    ''' <summary>
    ''' EncryptPW encrypts only while this is True; DecryptPW sets it when it meets a "$$" password.
    ''' </summary>
    Public Encrypt As Boolean
    ''' <summary>
    ''' Set by LoadFile when [MELLAFEN] has NO_ENCRYPT=TRUE and never cleared by LoadFile again; it
    ''' overrides Encrypt and keeps passwords in plain text.
    ''' </summary>
    Public NoEncrypt As Boolean = False
    '
    Public Function LoadFile(ByVal pFileName As String, Optional ByVal Create As Boolean = False) As Boolean
        ' Returns True only after the whole file is parsed. A missing file returns False unless
        ' Create is set. Any other error, such as more than 3000 entries, closes the file and
        ' returns False, although gCurrentIni already names the new file.
        On Error GoTo LoadErr
        'create = create the file if not found
        '
        Dim pLine As String
        Dim pSection As String
        ' Shadows the count field, so a load that fails keeps the previous record count; the value
        ' is copied to Me.count only at the end.
        Dim count As Integer
        Dim x As Integer
        '
        'handle the system define windows directory
        x = InStr(pFileName, "<WinDir>")
        If x > 0 Then
            ' Example: with SystemRoot C:\Windows and winbootdir unset, "<WinDir>app.ini" becomes
            ' "C:\Windows\app.ini".
            pFileName = Replace(pFileName, "<WinDir>", WinDir_Get)
        End If
        '
        'Set Current IniFile
        gCurrentIni = pFileName
        '
        On Error GoTo OpenErr
        ' Channel 99 is a fixed file number. OpenErr covers only this open; afterwards errors go
        ' to LoadErr.
        FileOpen(99, pFileName, OpenMode.Input)
        On Error GoTo LoadErr
        pSection = ""
        '
        count = 0
        Do Until EOF(99)
            pLine = LineInput(99)
            '
            If pLine <> "" Then
                If Left(pLine, 1) = "[" Then
                    ' Removes the first and last characters, so "[MELLAFEN]" gives MELLAFEN; text
                    ' after the closing bracket is not trimmed, and "[A] " gives "A]".
                    pSection = Mid(pLine, 2, Len(pLine) - 2)
                Else
                    ' Splits on the first "=" only: "Key=a=b" gives item Key and data "a=b". A
                    ' line without "=" becomes an item with empty data, and neither part is
                    ' trimmed.
                    x = InStr(pLine, "=")
                    count = count + 1
                    '
                    Ini(count).Section = pSection
                    If x > 0 Then
                        Ini(count).Item = Mid(pLine, 1, x - 1)
                        Ini(count).Data = Mid(pLine, x + 1, Len(pLine) - x)
                    Else
                        Ini(count).Item = pLine
                        Ini(count).Data = ""
                    End If

                End If

                ' After every non-empty line the most recent record is tested, so NO_ENCRYPT=TRUE
                ' under [MELLAFEN] switches encryption off for this object.
                If pSection = "MELLAFEN" And Ini(count).Item = "NO_ENCRYPT" And Ini(count).Data = "TRUE" Then
                    NoEncrypt = True
                End If
            End If
        Loop
        ' The cursor starts at record 1; read advances before it returns, so its first call after
        ' a load returns record 2.
        gCurrent = 1
        Me.count = count
        '
        LoadFile = True
        gInitialize = True
        FileClose(99)
        Exit Function
OpenErr:
        If Create Then
            ' With Create set, a file that cannot be opened is written from whatever records are
            ' currently in memory, and Resume retries the FileOpen that failed.
            Me.Save(pFileName)
            IO.File.AppendAllText(pFileName, "") 'Save writes nothing while no entry is loaded
            Resume
        End If
        ' Reached only when the file cannot be opened and Create is False; gInitialize and the
        ' loaded records stay as they were.
        LoadFile = False
        Exit Function
        '
LoadErr:
        ' LoadFile is still False here, so callers see a failed load even though some slots of Ini
        ' may already be overwritten.
        FileClose(99)
        Exit Function
        '
    End Function
    '
    Public Function read() As clsIni.stIniValue
        ' Moves forward one record before reading. Past the last record the cursor stays on count
        ' and an empty entry is returned, which callers can detect by an empty Section and Item.
        On Error GoTo ErrorHandler
        read = New clsIni.stIniValue
        '
        If gInitialize = False Then
            MsgBox("No File Loaded")
            Exit Function
        End If
        '
        gCurrent = gCurrent + 1
        If gCurrent > count Then
            gCurrent = count
            Exit Function
        Else
            read = Ini(gCurrent)
        End If
        '
        Exit Function
        '
ErrorHandler:
        ' Errors are reported through modMain.cErrCtl. Its gRTN answer either retries the failing
        ' statement, leaves with the default result, or ends the application's message loop. The
        ' other handlers in this class work the same way.
        modMain.cErrCtl.ErrorEvent("clsCN\" & "????\" & "Error " & Err.Number & "-" & Err.Description)
        Select Case modMain.cErrCtl.gRTN
            Case "RETRY"
                Resume
            Case "IGNORE"
                Exit Function
            Case Else
                Application.ExitThread()
                Exit Function
        End Select
    End Function
    '
    Public Function ReadPrev() As clsIni.stIniValue
        ' Moves back one record but never below 1, so at the first record it keeps returning that
        ' record.
        On Error GoTo ErrorHandler
        '
        ReadPrev = New clsIni.stIniValue
        '
        If gInitialize = False Then
            MsgBox("Nofile Loaded")
            Exit Function
        End If
        '
        gCurrent = gCurrent - 1
        '
        If gCurrent < 1 Then gCurrent = 1
        '
        ReadPrev = Ini(gCurrent)
        '
        Exit Function
        '
ErrorHandler:
        modMain.cErrCtl.ErrorEvent("clsCN\" & "????\" & "Error " & Err.Number & "-" & Err.Description)
        Select Case modMain.cErrCtl.gRTN
            Case "RETRY"
                Resume
            Case "IGNORE"
                Exit Function
            Case Else
                Application.ExitThread()
                Exit Function
        End Select
    End Function
    '
    Public Function WinDir_Get() As String
        Dim tempWinDir As String
        ' Environ returns "" for an undefined variable, so the result is just "\" when winbootdir
        ' is unset, which triggers the SystemRoot fallback.
        tempWinDir = Environ("winbootdir") & "\"
        If tempWinDir = "\" Then tempWinDir = Environ("SystemRoot") & "\"
        WinDir_Get = tempWinDir
    End Function
    '
    Public Sub Add(pSection As String, pItem As String, pData As String)
        ' Data equal to Find's "NOT FOUND" answer is dropped. A record for a known section is
        ' inserted after the last record of that section's first contiguous run, and an unknown
        ' section is appended at the end. Example: with [A]x, [A]y, [B]z, Add("A","w") puts w in
        ' slot 3 and moves z to slot 4.
        On Error GoTo ErrHandler
        Dim i As Integer
        Dim curSection As Boolean
        '
        If pData = "NOT FOUND" Then Exit Sub
        'if section does not exist then do
        'current equal count +1
        curSection = FindSection(pSection, False)
        ' FindSection searching from the start leaves gCurrent on the section's first record. When
        ' it fails, count + 1 makes the loop below skip and the Else branch append.
        If curSection = False Then gCurrent = count + 1
        'Useful when multiple items per section
        'Else, default CURRENT to last
        'Adds should be sequential not defaulted to current.....!
        Do Until gCurrent > count
            If Ini(gCurrent).Section <> pSection Then Exit Do
            gCurrent = gCurrent + 1
        Loop
        '
        If gCurrent <= count Then
            ' Copies from the end downward so no record is overwritten before it has been moved;
            ' this needs count below 3000.
            For i = count To gCurrent Step -1
                Ini(i + 1).Item = Ini(i).Item
                Ini(i + 1).Section = Ini(i).Section
                Ini(i + 1).Data = Ini(i).Data
            Next i
            count = count + 1
        Else
            count = count + 1
            ' The appended record becomes the current one; in the insert case gCurrent already
            ' points at the freed slot.
            gCurrent = count
        End If

        Ini(gCurrent).Section = pSection
        Ini(gCurrent).Item = pItem
        Ini(gCurrent).Data = pData
        '
        Exit Sub
        '
ErrHandler:
        modMain.cErrCtl.ErrorEvent("clsCN\" & "????\" & "Error " & Err.Number & "-" & Err.Description)
        Select Case modMain.cErrCtl.gRTN
            Case "RETRY"
                Resume
            Case "IGNORE"
                Exit Sub
            Case Else
                Application.ExitThread()
        End Select
    End Sub

    ''' <summary>
    ''' Returns the data of the first record matching both section and item, searching from record
    ''' 1, or from the record after the cursor when pContinue is True. A hit moves gCurrent to that
    ''' record. A miss leaves gCurrent alone and returns pDefault if one is given, else "NOT FOUND".
    ''' </summary>
    Public Function Find(pSection As String, pItem As String, Optional pDefault As String = "", Optional pContinue As Boolean = False) As String
        On Error GoTo ErrHandler
        Dim l As Integer
        '
        If pContinue = False Then
            gCurrent = 1
        Else
            gCurrent = gCurrent + 1
        End If
        For l = gCurrent To count
            'Empty values needed for "SITESERVER" adjustment when
            ' "SELECTIONS" or they are  "Filtered out" results cannot be saved.
            If pSection = Ini(l).Section Then
                If pItem = Ini(l).Item Then
                    Find = Ini(l).Data
                    ' A CNN value is decrypted and written back into the array, so the in-memory
                    ' copy stays plain text until Save encrypts it again.
                    If pItem = "CNN" Then
                        Ini(l).Data = DecryptPW(Ini(l).Data)
                        Find = Ini(l).Data
                    End If
                    gCurrent = l
                    Exit Function
                    '
                End If
            End If
        Next l
        'if not found, is a default defined?
        If pDefault <> "" And Find = "" Then
            Find = pDefault
        Else
            Find = "NOT FOUND"
        End If
        '
        Exit Function
        '
ErrHandler:
        modMain.cErrCtl.ErrorEvent("clsCN\" & "????\" & "Error " & Err.Number & "-" & Err.Description)
        Select Case modMain.cErrCtl.gRTN
            Case "RETRY"
                Resume
            Case "IGNORE"
                Exit Function
            Case Else
                Application.ExitThread()
                Exit Function
        End Select
    End Function
    '
    Public Function FindSection(pSection As String, Optional pContinue As Boolean = True) As Boolean
        On Error GoTo ErrHandler
        '
        Dim l As Integer
        '
        If pContinue = False Then gCurrent = 1
        '
        For l = gCurrent To count
            If pSection = Ini(l).Section Then
                FindSection = True
                gCurrent = l
                Exit Function
            End If
        Next l
        '
        Exit Function
        '
ErrHandler:
        modMain.cErrCtl.ErrorEvent("clsCN\" & "????\" & "Error " & Err.Number & "-" & Err.Description)
        Select Case modMain.cErrCtl.gRTN
            Case "RETRY"
                Resume
            Case "IGNORE"
                Exit Function
            Case Else
                Application.ExitThread()
                Exit Function
        End Select

    End Function
    '
    Public Sub Save(Optional ByVal pFileName As String = "")
        Dim pDataCurr As String
        Dim l As Integer
        Dim pChange As Boolean = False
        Dim pTOS As String
        On Error GoTo ErrHandler
        '
        If count <= 0 Then Exit Sub
        ' An empty name means the file last passed to LoadFile.
        If pFileName = "" Then pFileName = gCurrentIni
        '
        ' All sections are most likely deleted
        For l = 1 To count
            ' Saving is skipped when every record is blank, so a store whose records were all
            ' emptied leaves the file on disk untouched.
            If Trim(Ini(l).Data) <> "" Or Trim(Ini(l).Item) <> "" Or Trim(Ini(l).Section) <> "" Then
                pChange = True
                Exit For
            End If
        Next l
        '
        If pChange = False Then Exit Sub
        '
        For l = 1 To count
            ' pDataCurr starts as Nothing, which equals "", so records without a section at the
            ' top are written without a header. A section split into separate runs gets a header
            ' for each run.
            If pDataCurr <> Ini(l).Section Then
                pTOS = pTOS & "[" & Trim(Ini(l).Section) & "]" & vbNewLine 'add [Section] header and a CRF (once only)
                pDataCurr = Ini(l).Section
            End If
            If Ini(l).Item = "CNN" Then
                ' Encrypts in the array as well as in the output. EncryptPW leaves values already
                ' marked "$$" as they are, so saving twice does not encrypt twice.
                Ini(l).Data = EncryptPW(Ini(l).Data)
            End If
            pTOS = pTOS & Ini(l).Item & "=" & Ini(l).Data
            ' No line break follows the last record, so the file has no trailing newline.
            If l < count Then
                pTOS = pTOS & vbNewLine
            End If
        Next l
        '
        'Save the ini file:
        '
        Dim bytearray() As Byte
        If Len(Trim(pTOS)) > 0 Then
            bytearray = StringToArray(Trim(pTOS))
            ' UBound is the last index, one less than the byte count, hence the + 1 when writing.
            Dim pBytecount As Long = UBound(bytearray)
            Dim textfile As IO.FileStream
            If IO.File.Exists(pFileName) Then
                textfile = New IO.FileStream(pFileName, IO.FileMode.Truncate)
            Else
                textfile = New IO.FileStream(pFileName, IO.FileMode.Create)
                ' A newly created file is given change rights for the local Users group through
                ' CACLS, which is started without waiting for it to finish.
                Shell("CACLS " & Chr(34) & pFileName & Chr(34) & " /t /e /g Users:C", AppWinStyle.MinimizedFocus, False)
            End If
            textfile.Write(bytearray, 0, pBytecount + 1)
            textfile.Close()
        End If
        '
        Exit Sub
        '
ErrHandler:
        modMain.cErrCtl.ErrorEvent("clsCN\" & "????\" & "Error " & Err.Number & "-" & Err.Description)
        Select Case modMain.cErrCtl.gRTN
            Case "RETRY"
                Resume
            Case "IGNORE"
                Exit Sub
            Case Else
                Application.ExitThread()
        End Select
    End Sub


    Public Function StringToArray(ByVal vString As String) As Byte()
        StringToArray = System.Text.Encoding.Default.GetBytes(vString) 'the code page that LoadFile's LineInput reads
    End Function

    Public Function ArrayToString(ByVal vArray() As Byte) As String
        ArrayToString = System.Text.ASCIIEncoding.ASCII.GetString(vArray)
    End Function


    ''' <summary>
    ''' Overwrites the data of the record at gCurrent, so it must follow a Find that hit; Change
    ''' depends on this order.
    ''' </summary>
    Public Sub Update(ByVal pData As String)
        On Error GoTo ErrHandler
        '
        Ini(gCurrent).Data = pData
        '
        Exit Sub
        '
ErrHandler:
        modMain.cErrCtl.ErrorEvent("clsCN\" & "????\" & "Error " & Err.Number & "-" & Err.Description)
        Select Case modMain.cErrCtl.gRTN
            Case "RETRY"
                Resume
            Case "IGNORE"
                Exit Sub
            Case Else
                Application.ExitThread()
        End Select
    End Sub
    '
    Public Function Delete(Optional ByVal pSection As String = "", Optional pItem As String = "") As Boolean
        ' Removes one record and returns True. That record is the match for section and item, or,
        ' when only a section is given, the first record of that section at or after the cursor,
        ' or otherwise the current record. Returns False when the lookup fails.
        On Error GoTo ErrHandler
        Delete = False
        '''************limits to finding the next available not the best choice?*****************
        If pSection <> "" Then
            If pItem <> "" Then
                If Find(pSection, pItem) = "NOT FOUND" Then
                    Exit Function
                End If
            Else
                If FindSection(pSection) = False Then
                    Exit Function
                End If
            End If
        End If
        ' Later records move down one slot. Example: with count 4, removing record 2 copies 3 to 2
        ' and 4 to 3, blanks slot 4, and leaves count at 3 and gCurrent at 3.
        gCurrent = gCurrent + 1
        Dim l As Integer
        For l = gCurrent To count
            Ini(l - 1).Item = Ini(l).Item
            Ini(l - 1).Section = Ini(l).Section
            Ini(l - 1).Data = Ini(l).Data
        Next l
        Ini(count).Item = ""
        Ini(count).Section = ""
        Ini(count).Data = ""
        count = count - 1
        Delete = True
        Exit Function
        '
ErrHandler:
        modMain.cErrCtl.ErrorEvent("clsCN\" & "????\" & "Error " & Err.Number & "-" & Err.Description)
        Select Case modMain.cErrCtl.gRTN
            Case "RETRY"
                Resume
            Case "IGNORE"
                Exit Function
            Case Else
                Application.ExitThread()
                Exit Function
        End Select
    End Function
    '
    Public Sub clear()
        ' Only count and slot 1 are reset. Other slots keep stale values but stay unreachable,
        ' since every loop stops at count and Add overwrites a slot before using it.
        On Error GoTo ErrHandler
        '
        count = 0
        Ini(1).Section = ""
        Ini(1).Item = ""
        Ini(1).Data = ""
        '
        Exit Sub
        '
ErrHandler:
        modMain.cErrCtl.ErrorEvent("clsCN\" & "????\" & "Error " & Err.Number & "-" & Err.Description)
        Select Case modMain.cErrCtl.gRTN
            Case "RETRY"
                Resume
            Case "IGNORE"
                Exit Sub
            Case Else
                Application.ExitThread()
        End Select
    End Sub
    '
    Public Sub Change(pSection As String, pItem As String, pData As String)
        ' Updates the record when Find locates section and item, or else adds it. The "NOT FOUND"
        ' marker is never stored, and CNN values are encrypted first so the array holds the
        ' on-disk form.
        On Error GoTo ErrHandler
        '
        If pData = "NOT FOUND" Then Exit Sub
        'Encrypt pw on change
        If pItem = "CNN" Then pData = EncryptPW(pData)
        '
        If Me.Find(pSection, pItem) = "NOT FOUND" Then
            Me.Add(pSection, pItem, pData)
        Else
            Me.Update(pData)
        End If
        '
        Exit Sub
        '
ErrHandler:
        modMain.cErrCtl.ErrorEvent("clsCN\" & "????\" & "Error " & Err.Number & "-" & Err.Description)
        Select Case modMain.cErrCtl.gRTN
            Case "RETRY"
                Resume
            Case "IGNORE"
                Exit Sub
            Case Else
                Application.ExitThread()
        End Select
    End Sub

    ''' <summary>
    ''' Encrypts only the Password value inside a connection string and prefixes it with "$$".
    ''' Example: for "server=s;Password=abc;db=d", i = 18 (the 1-based position of the "=") and j =
    ''' 22, giving head "server=s;Password=", tail ";db=d" and pw "abc". Without a following ";" the
    ''' password runs to the end and the tail is empty.
    ''' </summary>
    Private Function EncryptPW(ByVal pCNN As String) As String
        If Encrypt = False Or NoEncrypt = True Or pCNN.IndexOf("Password=") = -1 Then Return pCNN
        Dim returnval As String = pCNN
        Dim i, j As Integer
        Dim pw As String = ""
        Dim encrpt As New clsEncryption
        Dim cnnParts(1) As String
        i = pCNN.IndexOf("Password=") + 9
        j = pCNN.IndexOf(";", i)
        If j = -1 Then j = pCNN.Length
        j = j + 1
        cnnParts(0) = Mid(pCNN, 1, i)
        cnnParts(1) = Mid(pCNN, j)
        pw = Mid(pCNN, i + 1, j - i - 1)
        If Mid(pw, 1, 2) <> "$$" Then
            Encrypt = True
            pw = encrpt.EncryptStr(pw, eKey)
            Return cnnParts(0) & "$$" & pw & cnnParts(1)
        Else
            Return returnval
        End If

    End Function

    ''' <summary>
    ''' Uses the same split as EncryptPW. Only a value starting with "$$" is decrypted, with the
    ''' marker removed; anything else, or any exception, returns the string unchanged. Meeting an
    ''' encrypted value sets Encrypt so the next Save encrypts it again.
    ''' </summary>
    Private Function DecryptPW(ByVal pCNN As String) As String
        Dim returnval As String = pCNN
        Dim i, j As Integer
        Dim pw As String = ""
        Dim Decrpt As New clsEncryption
        Dim cnnParts(1) As String
        Try
            i = pCNN.IndexOf("Password=") + 9
            j = pCNN.IndexOf(";", i)
            If j = -1 Then j = pCNN.Length
            j = j + 1
            cnnParts(0) = Mid(pCNN, 1, i)
            cnnParts(1) = Mid(pCNN, j) 'j is 1 in front of the beg. of the string
            pw = Mid(pCNN, i + 1, j - i - 1)
            If Mid(pw, 1, 2) = "$$" Then
                Encrypt = True
                pw = Decrpt.DecryptStr(Mid(pw, 3), eKey)
                Return cnnParts(0) & pw & cnnParts(1)
            End If
        Catch ex As Exception

        End Try
        Return returnval
    End Function

    ''' <summary>
    ''' Finds the next record after the cursor with the same section and item, which by default are
    ''' those of the current record; this lets callers walk through repeated keys.
    ''' </summary>
    Public Function ReadEqual(Optional pSection As String = "", Optional pItem As String = "") As String
        On Error GoTo ErrHandler
        '
        If gInitialize = False Then
            MsgBox("No File Loaded")
            Exit Function
        End If
        '
        If pSection = "" Then pSection = Ini(gCurrent).Section
        If pItem = "" Then pItem = Ini(gCurrent).Item
        '
        ReadEqual = Me.Find(pSection, pItem, , True)
        '
        Exit Function
        '
ErrHandler:
        modMain.cErrCtl.ErrorEvent("clsCN\" & "????\" & "Error " & Err.Number & "-" & Err.Description)
        Select Case modMain.cErrCtl.gRTN
            Case "RETRY"
                Resume
            Case "IGNORE"
                Exit Function
            Case Else
                Application.ExitThread()
                Exit Function
        End Select
    End Function
    '
    Public Sub RemoveWindowsINI(ByVal pWinDir As String, ByVal pAppDataDir As String)
        'WARNING:  WINDOWS ONLY CONCEPT
        'NO LOGGING OR TRAPPING INFO GIVEN

        'THIS WILL ADJUST WHEN THE BUSINSES RULES AND CFG FILES CHANGE
        '1) Create BATCH file
        'remini.bat
        Dim pBatText As String
        ' The batch file deletes Mellafen.ini from pWinDir, which is joined without a separator
        ' and so must already end with one.
        pBatText = "del " & Chr(34) & pWinDir & "Mellafen.ini" & Chr(34) &
        vbCrLf & vbCrLf &
        "exit"

        Dim pBatFile As String
        Dim remINIBat As String
        remINIBat = "remINI.bat"

        ' pAppDataDir is joined the same way. An existing batch file is replaced, then the new one
        ' is run through the shell, waited on and deleted.
        pBatFile = pAppDataDir & remINIBat
        Try
            If System.IO.File.Exists(pBatFile) Then
                'Reset
                System.IO.File.Delete(pBatFile)
            End If
            '
            'Create new REMINI.bat
            System.IO.File.WriteAllText(pBatFile, pBatText)

            ' 2)  Execute BATCH file
            Dim start As New ProcessStartInfo()
            With start
                .UseShellExecute = True
                .WorkingDirectory = pAppDataDir
                .FileName = remINIBat
            End With
            ' A failure to start the batch file is ignored so the delete below still runs; other
            ' failures are shown to the user.
            Try
                Dim proc As Process = Process.Start(start)
                proc.WaitForExit()
            Catch ex As Exception

            End Try
            '3) Delete BATCH file
            System.IO.File.Delete(pBatFile)
            '
            '
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
End Class
