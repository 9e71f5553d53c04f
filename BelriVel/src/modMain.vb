Imports System.Data.SqlClient
Imports System.IO

Module modMain
    Public cINI As New clsIni
    Public cErrCtl As New clsErrCtl
    Public cEncryption As New clsEncryption
    Public cCN As clsCN
    Public cSecUser As clsDS
    Public cFrmMain As frmMain
    Public cFrmMain2 As frmMain2

    Public gNavPath As String
    Public gBinPath As String = ""
    Public gCNNStr As String
    Public gServer As String
    Public gDatabase As String
    Public gEnvironment As String = "PRODUCTION"
    'Before sign-in this is the connections manager that stands beside BelriVel.exe; MMGetLatest then points it at the program it fetched.
    Public gLocalFilePath As String = Path.Combine(Application.StartupPath, "VelnoVik.exe")
    Public gBelriVelPath As String
    Public MMStatus As Label

    ''' <summary>
    ''' Brings pProgramName (pType gives its extension) from the ACTIVE row of Programs for gEnvironment into
    ''' pPath when the local file is missing or its time differs from the row's DateTime, and gives the file that
    ''' time. gLocalFilePath (and for an EXE gBelriVelPath) then names the file. False, with a message, when the
    ''' program is not there.
    ''' </summary>
    Public Function MMGetLatest(ByVal pPath As String, ByVal pProgramName As String, ByVal pType As String) As Boolean
        Dim tmpName As String = pProgramName
        If Not tmpName.EndsWith("." & pType, StringComparison.OrdinalIgnoreCase) Then tmpName = tmpName & "." & pType
        Dim tmpFile As String = Path.Combine(pPath, tmpName)

        Try
            MMStatus.Text = "Checking " & tmpName
            Application.DoEvents()

            Dim tmpCmd As New SqlCommand("SELECT DateTime, Program FROM Programs WHERE Environment = @env AND ProgramName = @name AND Status = 'ACTIVE'", cCN.gCNN)
            tmpCmd.Parameters.AddWithValue("@env", gEnvironment)
            tmpCmd.Parameters.AddWithValue("@name", tmpName)
            Dim tmpDS As New DataSet
            Call New SqlDataAdapter(tmpCmd).Fill(tmpDS)
            If tmpDS.Tables(0).Rows.Count = 0 Then
                MsgBox("BelriVel.modMain : Unable to find " & tmpName)
                Return False
            End If

            Dim tmpRow As DataRow = tmpDS.Tables(0).Rows(0)
            Dim tmpDateTime As DateTime = tmpRow!DateTime
            If Not File.Exists(tmpFile) OrElse File.GetLastWriteTime(tmpFile) <> tmpDateTime Then
                MMStatus.Text = "Getting latest " & tmpName
                Application.DoEvents()
                'A running program can be renamed but not written over, so the old file steps aside.
                If File.Exists(tmpFile) Then
                    File.Delete(tmpFile & ".old")
                    File.Move(tmpFile, tmpFile & ".old")
                End If
                File.WriteAllBytes(tmpFile, tmpRow!Program)
                File.SetLastWriteTime(tmpFile, tmpDateTime)
            End If

            gLocalFilePath = tmpFile
            If UCase(pType) = "EXE" Then gBelriVelPath = tmpFile
            MMStatus.Text = ""
            Return True
        Catch ex As Exception
            MsgBox("BelriVel.modMain : Unable to get " & tmpName & vbCrLf & ex.Message)
            Return False
        End Try
    End Function
End Module
