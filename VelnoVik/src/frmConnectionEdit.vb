''' <summary>
''' Adds or edits one named database connection held in the cINI store. When the form loads, a
''' non-empty gName means edit: the stored CNN string is split into server, user, password and
''' database fields, and the WAN and GETLATEST settings are read. An empty gName means add, with
''' default values. On OK the fields are rebuilt into a connection string and checked against other
''' connections' strings and names. The connection is renamed if needed, written under its own name
''' and under SYSTEMEDX, and saved, and then the connections list is rebuilt.
''' </summary>
Public Class frmConnectionEdit
    ''' <summary>
    ''' Name of the connection being edited, or empty to add one; it must be set before the form
    ''' loads. cmdOK compares it with the typed name to detect a rename and to skip this
    ''' connection's own entries.
    ''' </summary>
    Public gName As String

    Private Sub frmConnectionEdit_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim A As String
        Dim AStart As Integer
        Dim AEnd As Integer
        Dim AUserID As String
        Dim APassword As String
        Dim ADatabase As String

        If gName <> "" Then
            ' Edit Name of Connection
            txtName.Text = gName

            ' Find and parse out connection string
            cINI.Encrypt = True
            ' The server is the text between the first "=" and the next ";", so it must be the
            ' first key, as cmdOK writes it; "server=DB1;database=X;..." gives "DB1".
            A = cINI.Find(gName, "CNN", "", False)
            AStart = InStr(A, "=")
            AEnd = InStr(AStart, A, ";")
            If AEnd > 0 And AStart > 0 Then
                txtServer.Text = Mid(A, AStart + 1, AEnd - AStart - 1)
            End If

            ' Verify if user ID or Trusted
            AStart = InStr(A, "Trusted_Connection")
            ' InStr returns 0 when the key is absent, which makes AStart exactly 8, so a value
            ' above 8 means the key was found.
            AStart = InStr(A, "User ID=") + 8
            If AStart > 8 Then
                AEnd = InStr(AStart, A, ";")
                AUserID = Mid(A, AStart, AEnd - AStart)
            End If

            AStart = InStr(A, "Password=") + 9
            If AStart > 9 Then
                AEnd = InStr(AStart, A, ";")
                ' cmdOK writes Password last with no trailing ";", so the end falls back to one
                ' past the string; for "...;Password=abc" Mid takes the three characters "abc".
                If AEnd = 0 Then
                    AEnd = Len(A) + 1
                End If
                APassword = Mid(A, AStart, AEnd - AStart)
            End If

            ' The search is case-sensitive for lowercase "database=", as cmdOK writes it; without
            ' that key the database defaults to SMXBASE.
            AStart = InStr(A, "database=") + 9
            If AStart > 9 Then
                AEnd = InStr(AStart, A, ";")
                If AEnd = 0 Then
                    AEnd = Len(A) + 1
                End If
                ADatabase = Mid(A, AStart, AEnd - AStart)
            Else
                ADatabase = "SMXBASE"
            End If

            txtUserID.Text = AUserID
            txtPassword.Text = APassword
            txtDatabase.Text = ADatabase

            ' Only NEVER and ALWAYS set the combo; any other value leaves its current text.
            A = cINI.Find(gName, "WAN", "", False)
            If A = "NEVER" Then
                cmbWAN.Text = "NEVER"
            End If
            If A = "ALWAYS" Then
                cmbWAN.Text = "ALWAYS"
            End If

            A = cINI.Find(gName, "GETLATEST", "", False)
            ' Any value except "NO", including a missing one, checks the box.
            If A = "NO" Then
                chkGetLatest.Checked = False
            Else
                chkGetLatest.Checked = True
            End If

        Else
            ' ADD Connection
            Me.txtDatabase.Text = "SMXBASE"
            chkGetLatest.Checked = True
        End If

        ' The form is shown and pending messages processed first, so that the name box can take
        ' focus.
        Me.Show()
        System.Windows.Forms.Application.DoEvents()
        txtName.Focus()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim c As String
        Dim Cnn As String
        Dim i As Integer
        Dim Found As Boolean

        ' Build connection string
        c = "server=" & Trim(txtServer.Text)
        c = c + ";database=" & Trim(txtDatabase.Text) + ";"
        c = c & "User ID=" & Trim(txtUserID.Text) & ";Password=" & Trim(txtPassword.Text)

        ' Verify it does not already exist
        i = InStrRev(c, "=")
        Found = False
        If i > 0 Then
            ' InStrRev found the last "=", the one after Password, so this prefix leaves the
            ' password out; two connections that differ only in password count as duplicates.
            Cnn = Mid(c, 1, i)
            For i = 0 To cINI.count
                If cINI.Ini(i).Item = "CNN" Then
                    If Mid(cINI.Ini(i).Data, 1, Len(Cnn)) = Cnn Then
                        ' Entries under this connection's own name and under SYSTEMEDX, which
                        ' holds a copy of a saved connection, are not treated as clashes.
                        If cINI.Ini(i).Section <> Me.gName And cINI.Ini(i).Section <> "SYSTEMEDX" Then
                            Found = True
                            Exit For
                        End If
                    End If
                End If
            Next
        End If
        If Found = True Then
            MsgBox("Item already exists with this connection")
            Exit Sub
        End If

        ' Name changed?
        If gName <> Trim(txtName.Text) Then
            ' Verify it does not already exist
            Found = False
            ' Find and ReadEqual walk every SERVER value in CNNS until "NOT FOUND", so the whole
            ' list is checked for the new name.
            Cnn = cINI.Find("CNNS", "SERVER", "", False)
            Do Until Cnn = "NOT FOUND"
                If Cnn = Trim(txtName.Text) Then
                    Found = True
                End If
                Cnn = cINI.ReadEqual("CNNS", "SERVER")
            Loop

            If Found = False Then
                If gName = "" Then
                    ' ADD Connection
                    cINI.Add("CNNS", "SERVER", Trim(txtName.Text))
                Else
                    ' EDIT name of connection
                    Cnn = cINI.Find("CNNS", "SERVER", "", False)
                    Do Until Cnn = "NOT FOUND"
                        If Cnn = Trim(gName) Then
                            Found = True
                            Exit Do
                        End If
                        Cnn = cINI.ReadEqual("CNNS", "SERVER")
                    Loop
                    If Found = True Then
                        ' After the loop stops on the old name, gCurrent is used as the index of
                        ' that entry, and its value is replaced. Then every entry in the old
                        ' section moves to the new name, so CNN, WAN and GETLATEST follow the
                        ' rename.
                        cINI.Ini(cINI.gCurrent).Data = Trim(txtName.Text)
                        For i = 0 To cINI.count
                            If cINI.Ini(i).Section = gName Then
                                cINI.Ini(i).Section = Trim(txtName.Text)
                            End If
                        Next
                    End If
                End If
            Else
                MsgBox(txtName.Text + " already exists.")
                Exit Sub
            End If
        End If

        ' Create 2 entries of connection information; one for the named connection and one for the system entry.
        cINI.Change(Trim(txtName.Text), "CNN", c)
        ' Every setting is also written under SYSTEMEDX, so that section mirrors whichever
        ' connection was saved last.
        cINI.Change("SYSTEMEDX", "CNN", c)

        cINI.Change(Trim(txtName.Text), "WAN", cmbWAN.Text)
        cINI.Change("SYSTEMEDX", "WAN", cmbWAN.Text)
        If chkGetLatest.Checked = True Then
            cINI.Change(Trim(txtName.Text), "GETLATEST", "YES")
            cINI.Change("SYSTEMEDX", "GETLATEST", "YES")
        Else
            cINI.Change(Trim(txtName.Text), "GETLATEST", "NO")
            cINI.Change("SYSTEMEDX", "GETLATEST", "NO")
        End If

        cINI.Save("")

        ' Rebuild list incase the name changed
        modMain.cFrmConnections.lvwCNN_Build()

        Me.Close()
    End Sub

    Private Sub chkTrusted_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    ''' <summary>
    ''' Closes without writing anything to cINI.
    ''' </summary>
    Private Sub cmdCancel_Click_1(ByVal sender As System.Object, ByVal e As EventArgs) Handles cmdCancel.Click
        Close()
    End Sub

End Class
