Public Class frmBTErr

    Inherits System.Windows.Forms.Form
    'Variables
    Public pProc As String
    Public flgRetry As Boolean
    Dim flgWait As Boolean
    Dim AutoRetry As Integer
    Public pUser As String
    Public gExtendedDsc As String   'Separate Extended description to add when error happened

    Public pRtn As String

    'Form
    Public Sub ErrorEvent(Optional ByVal pQuickError As String = "", Optional ByVal pButton As Byte = 6, Optional ByVal pErr As String = "", Optional ByVal pDsc As String = "", Optional ByVal pRecovery As String = "", Optional ByVal pAutoRetry As Integer = 0, Optional ByVal pExtendedDsc As String = "")
        Dim pStk As New StackTrace 'This is for calling routines where we need them for debugging errors
        Dim pFrm As StackFrame
        Dim pItem As ListViewItem
        Dim pCNT As Integer
        Dim pUserMessage As String
        Dim pClass As String
        Dim pMethod As String

        'Load controls with messages
        Status.Text = ""
        ' Must be set before ErrMsgBld runs, because ErrMsgBld appends it to the built message.
        gExtendedDsc = pExtendedDsc 'Separate Extended description to add when error happened

        'Determine buttons which will be displayed
        cmdIgnore.Enabled = False
        cmdRetry.Enabled = False
        cmdCancel.Enabled = False
        ' pButton is a bit mask: 1 enables Ignore, 2 Retry, 4 Cancel. The default 6 enables Retry
        ' and Cancel only.
        If pButton And 1 Then cmdIgnore.Enabled = True
        If pButton And 2 Then cmdRetry.Enabled = True
        If pButton And 4 Then cmdCancel.Enabled = True

        'Prepare message for display
        If pErr = "" Then
            ' ErrMsgBld writes pErr and pRecovery ByRef, so any recovery text the caller passed is
            ' replaced here.
            ErrMsgBld(pErr, pRecovery, pQuickError)
        End If

        'Perform call stack looking for caller
        pFrm = pStk.GetFrame(1)

        'Program Name
        lblProgram.Text = pFrm.GetMethod().ReflectedType.Assembly.GetName.Name
        pClass = pFrm.GetMethod().ReflectedType.Name
        pMethod = pStk.GetFrame(1).GetMethod.Name

        'Error
        lblError.Text = pClass & ":" & pMethod & vbCrLf & vbCrLf & pErr
        'Recovery
        lblRecovery.Text = pRecovery

        'Add String to the listview
        For pCNT = 1 To 5
            pFrm = pStk.GetFrame(pCNT)
            'This is if the calling procedures are Ref: Assembly, we do not want to update this function.
            If Strings.Left(pFrm.GetMethod().ReflectedType.Name, 6) = "Unsafe" Then
                Exit For
            End If

            pItem = New ListViewItem
            pItem.Text = pFrm.GetMethod().ReflectedType.Name
            pItem.SubItems.Add(pStk.GetFrame(pCNT).GetMethod.Name)

            lvStack.Items.Add(pItem)
        Next pCNT

        'Show message and wait for response
        If pUser <> "" Then pUserMessage = " User : " & pUser Else pUserMessage = ""

        Me.Show()

        ' The timer ticks every 1000 ms. With pAutoRetry = 3 the status counts 2, 1, 0 and retry
        ' fires on the fourth tick, about 4 seconds.
        If pAutoRetry > 0 Then
            'Retry in pAutoRetry seconds
            AutoRetry = pAutoRetry
            timRetry.Enabled = True
        End If

        flgWait = True
        'wait until we get a response
        Do While flgWait
            ' DoEvents keeps the dialog's buttons and timer working while the caller is held here.
            System.Windows.Forms.Application.DoEvents()
        Loop
        Me.Hide()

    End Sub

    Private Sub ErrMsgBld(ByRef pErr As String, ByRef pRecovery As String, ByVal pQuickError As String)
        If pQuickError <> "" Then
            pErr = pQuickError
        Else
            ' Str puts a leading space before a positive number, so error 5 gives " 5-" followed
            ' by the description.
            pErr = Str(Err.Number) & "-" & Err.Description
        End If

        'Separate Extended description to add when error happened
        'Added Extended description to be appended
        If gExtendedDsc <> "" Then
            ' Appended with no separator, so the extended text should bring its own spacing.
            pErr = pErr & gExtendedDsc
        End If

        pRecovery = "Contact Mellafen @ 555-010-0100 with the above information."
    End Sub

    Private Sub cmdRetry_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRetry.Click
        pRtn = "RETRY"
        flgRetry = True
        flgWait = False
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        flgRetry = False
        flgWait = False
        System.Windows.Forms.Application.Exit()
        Me.Close()
    End Sub

    Private Sub frmBTErr_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub timRetry_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timRetry.Tick
        'This is to auto retry a set number of times before cause an error.
        timRetry.Enabled = False
        If AutoRetry > 0 Then
            AutoRetry = AutoRetry - 1
            Status.Text = "Retrying in " & AutoRetry & " secs."
            timRetry.Enabled = True
        Else
            Status.Text = "Retrying"
            pRtn = "RETRY"
            flgRetry = True
            flgWait = False
        End If
    End Sub

    Private Sub cmdIgnore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdIgnore.Click
        pRtn = "IGNORE"
        flgWait = False
    End Sub
End Class
