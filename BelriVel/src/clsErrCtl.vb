''' <summary>
''' ErrorEvent reports the current Err number and description, labelled with the type and method
''' that called it, and leaves the outcome in gRTN as "RETRY", "IGNORE" or empty. gMode picks how
''' the error is shown. In "FRMERR" mode, frmErr must already hold a form exposing gProgramName,
''' gMsg, ShowDialog and gRTN; it is shown modally and its gRTN is copied back. In "EXIT" mode, a
''' three-second timer starts before the Retry/Cancel box opens, and its first tick disables the
''' timer and calls Application.Exit.
''' </summary>
Public Class clsErrCtl
    Public gMode As String = "FRMERR" '"SUPPRESS", "IGNORE", "EXIT", "FRMERR"(Default) | Set Mode
    Public gRTN As String '"RETRY" - to Retry | For "Try Again" and "FrmErr"
    Public frmErr As Object 'This must be dynamic. You cannot have a reference to the FrmErr from here.
    Private WithEvents gTimExit As New Timer
    Public Sub ErrorEvent(Optional ByVal pExtendedMsg As String = "")
        Dim DoDefault As Boolean
        Dim cTrace As New StackTrace
        Dim cFrame As System.Diagnostics.StackFrame
        Dim gProg As String
        Dim gMethod As String
        Dim gMsg As String

        gRTN = ""
        ' Frame 1 is the method that called ErrorEvent. Special-name methods, such as
        ' constructors, are reported as "New".
        cFrame = cTrace.GetFrame(1)
        gProg = cFrame.GetMethod.ReflectedType.FullName
        If cTrace.GetFrame(1).GetMethod.IsSpecialName Then
            gMethod = "New"
        Else
            gMethod = cTrace.GetFrame(1).GetMethod.Name
        End If
        gMsg = "Error: " & Err.Number & "-" & Err.Description
        If pExtendedMsg <> "" Then
            gMsg = gMsg & vbNewLine & vbNewLine & pExtendedMsg
        End If

        ' Any mode other than SUPPRESS, IGNORE, FRMERR or EXIT leaves DoDefault set, so it gets
        ' the plain Retry/Cancel box below.
        DoDefault = True
        Select Case gMode
            Case "SUPPRESS", "IGNORE"                 ' Handle event.
                DoDefault = False                    ' Cancel default.
        End Select

        Select Case gMode
            Case "FRMERR"
                frmErr.gProgramName = gProg & "." & gMethod
                frmErr.gMsg = gMsg
                frmErr.ShowDialog()
                DoDefault = False
                gRTN = frmErr.gRTN

            Case "EXIT"
                gTimExit.Interval = 3000
                gTimExit.Enabled = True
                DoDefault = False
                If MsgBox(gMsg & vbNewLine & vbNewLine & "Program: " & gProg & "." & gMethod, MsgBoxStyle.RetryCancel) = MsgBoxResult.Retry Then
                    gRTN = "RETRY"
                End If

        End Select

        If DoDefault Then
            If MsgBox(gMsg & vbNewLine & vbNewLine & "Program: " & gProg & "." & gMethod, MsgBoxStyle.RetryCancel) = MsgBoxResult.Retry Then
                gRTN = "RETRY"
            End If
        End If

        ' IGNORE sets gRTN last, so callers see "IGNORE" instead of empty. SUPPRESS shows nothing
        ' and leaves gRTN empty.
        Select Case gMode
            Case "IGNORE"
                gRTN = "IGNORE"
        End Select

    End Sub

    Private Sub gTimExit_Tick(sender As Object, e As EventArgs) Handles gTimExit.Tick
        gTimExit.Enabled = False
        Application.Exit()

    End Sub

End Class
