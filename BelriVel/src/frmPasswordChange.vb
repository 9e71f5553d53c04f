Imports BelriVel.XNetSimple
Imports System.Net

''' <summary>
''' Form that checks and saves a new password for one user. The caller sets the public fields before
''' showing it and can read PasswordChanged after it closes.
''' </summary>
Public Class frmPasswordChange

    ''' <summary>
    ''' Shown in txtUserID on load. The SecUser lookup on save reads the text box, while the history
    ''' lookup uses this field.
    ''' </summary>
    Public gUserID As String
    ''' <summary>
    ''' Nonzero means the user is linked to XNet, which enforces the stricter rule and enables the
    ''' remote update. cmdSave_Click fills it from the SecUser row when it is 0.
    ''' </summary>
    Public gXNetUserId As Integer
    ''' <summary>
    ''' Score from 0 to 3, recomputed on every keystroke in txtPassword by Password_Strength.
    ''' </summary>
    Public gPasswordStrength As Integer
    ''' <summary>
    ''' Minimum score loaded from Config on form load. The default of 0 sets no minimum.
    ''' </summary>
    Public gConfigPasswordStrength As Integer
    ''' <summary>
    ''' How many recent passwords are checked for reuse. With 0, SELECT TOP 0 returns no rows and
    ''' the check is skipped.
    ''' </summary>
    Public gPasswordPreviousCheck As Integer
    Public XNetLogin As XNetSimpleLoginManager
    ''' <summary>
    ''' When left Nothing, a token is obtained on save by authenticating with the old password.
    ''' </summary>
    Public XNetToken As XNetSimpleLoginManager.TokenModel
    Public XNetClient As String
    Public XNetClientSecret As String
    Public NavNetID As String

    ''' <summary>
    ''' Set to True only after the local save succeeds.
    ''' </summary>
    Public PasswordChanged As Boolean = False

    ''' <summary>
    ''' A blank or whitespace-only message leaves lblMsg with its designer text.
    ''' </summary>
    Sub New(Optional pMsg As String = "")

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        If Trim(pMsg) <> "" Then
            lblMsg.Text = pMsg
        End If

    End Sub

    Private Sub frmPasswordChange_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Reset first, so a missing or non-numeric Config value leaves no minimum.
        gConfigPasswordStrength = 0
        Dim lDs As DataSet = cCN.Open("SELECT * FROM Config WHERE Type = 'SECURITYPASSSTRENGTH'", 60)
        If lDs.Tables(0).Rows.Count > 0 Then
            If IsNumeric(lDs.Tables(0).Rows(0)("Value")) Then
                gConfigPasswordStrength = lDs.Tables(0).Rows(0)("Value")
            End If
        End If

        gPasswordPreviousCheck = 0
        lDs = cCN.Open("SELECT * FROM Config WHERE Type = 'SECURITYPASSPREVCHECK'", 60)
        If lDs.Tables(0).Rows.Count > 0 Then
            If IsNumeric(lDs.Tables(0).Rows(0)("Value")) Then
                gPasswordPreviousCheck = lDs.Tables(0).Rows(0)("Value")
            End If
        End If

        ' Seeds the user id box that cmdSave_Click uses for the SecUser lookup.
        txtUserID.Text = gUserID

    End Sub

    Private Sub txtPassword_TextChanged(sender As Object, e As EventArgs) Handles txtPassword.TextChanged
        ' Keeps gPasswordStrength current so cmdSave_Click can compare it without rescoring.
        Password_Strength(txtPassword.Text)
    End Sub

    ''' <summary>
    ''' Passwords under 8 characters score 0, and 8 or more score 1. A digit or any character
    ''' outside 0-9, A-Z and a-z raises the score to 2, and passing IsPasswordXNetStrong raises it
    ''' to 3. For example, "abcdefgh" scores 1, "abcdefg1" scores 2 and "Abcdefg1" scores 3.
    ''' </summary>
    Private Sub Password_Strength(pPassword As String)
        gPasswordStrength = 0

        Dim px As Integer
        Dim vHasNumber As Boolean
        Dim vHasNonAlphaNumeric As Boolean

        If pPassword.Length >= 8 Then

            gPasswordStrength = 1

            For px = 0 To Len(pPassword) - 1
                If IsNumeric(pPassword(px)) Then
                    vHasNumber = True
                    Exit For
                End If
            Next

            ' Compares each character against the edges of the 0-9, A-Z and a-z ranges. Anything
            ' below, above or between them counts as non-alphanumeric.
            For px = 0 To Len(pPassword) - 1
                If pPassword(px) < "0" Then
                    vHasNonAlphaNumeric = True
                End If
                If pPassword(px) > "z" Then
                    vHasNonAlphaNumeric = True
                End If
                If pPassword(px) > "9" And pPassword(px) < "A" Then
                    vHasNonAlphaNumeric = True
                End If
                If pPassword(px) > "Z" And pPassword(px) < "a" Then
                    vHasNonAlphaNumeric = True
                End If
            Next px

            If vHasNumber = True And vHasNonAlphaNumeric = False Then
                gPasswordStrength = 2
            End If

            If vHasNonAlphaNumeric = True Then
                gPasswordStrength = 2
            End If

            If IsPasswordXNetStrong(pPassword) Then
                gPasswordStrength = 3
            End If

        End If

        ' Scores 0 and 1 share the first image, so short passwords and letter-only passwords look
        ' the same.
        Select Case gPasswordStrength
            Case 0
                pbPasswordStrength.Image = ilPassStrength.Images.Item(0)
            Case 1
                pbPasswordStrength.Image = ilPassStrength.Images.Item(0)
            Case 2
                pbPasswordStrength.Image = ilPassStrength.Images.Item(1)
            Case 3
                pbPasswordStrength.Image = ilPassStrength.Images.Item(2)
        End Select

    End Sub


    ''' <summary>
    ''' Steps run in this order: local rule checks, history check, old password verification, XNet
    ''' authentication and update, then the local write. A failed remote update returns before the
    ''' SecUser row is changed.
    ''' </summary>
    Private Sub cmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click
        Dim lAuthResponse As XNetSimpleLoginManager.HttpResponseModel = Nothing
        If cSecUser Is Nothing Then
            cSecUser = New clsDS("SECUSER", cCN)
        End If

        ' An empty password is rejected only when a minimum strength is configured. Otherwise it
        ' is allowed and later stored as NULL.
        If txtPassword.Text = "" And gConfigPasswordStrength > 0 Then
            MsgBox("Password must be at least 6 characters.", MsgBoxStyle.Information)
            Exit Sub
        End If

        If txtPassword.Text <> txtConfirmPassword.Text Then
            MsgBox("Passwords are not the same!", MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        If gConfigPasswordStrength > gPasswordStrength Then
            MsgBox("Password is not secure enough!" & vbCrLf & vbCrLf & "Try using a mix of letters, numbers, and/or special characters.", MsgBoxStyle.Information)
            Exit Sub
        End If

        ' Compares against the typed old password, which is only verified against the database
        ' further down.
        If txtOldPassword.Text = txtPassword.Text Then
            MsgBox("New password cannot be the same as the old password.", MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        ' Linked users must pass the regex rule whatever the configured minimum is.
        If gXNetUserId <> 0 Then
            If Not IsPasswordXNetStrong(txtPassword.Text) Then
                MsgBox("Since your user is linked to an XNet User, your new password must be at least 8 characters long and contain at least 3 of the following:" & vbCrLf & "   upper case (A-Z)" & vbCrLf & "   lower case (a-z)" & vbCrLf & "   number (0-9)" & vbCrLf & "   special character (e.g. !@#$%^&*)")
                Exit Sub
            End If
        End If

        ' Reads the newest gPasswordPreviousCheck stored passwords. The comparison ignores case,
        ' so "Secret1!" matches a stored "SECRET1!".
        Dim lDs As DataSet = cCN.Open("SELECT TOP " & gPasswordPreviousCheck & " PasswordEncrypted FROM SecPrevPass WHERE UserID = '" & Replace(gUserID, "'", "''") & "' ORDER BY DateTime DESC", 60)
        For Each lPrevRow As DataRow In lDs.Tables(0).Rows
            If UCase(txtPassword.Text) = UCase(cEncryption.Decrypt(lPrevRow("PasswordEncrypted"), "")) Then
                MsgBox("Password has been used previously")
                Exit Sub

            End If
        Next


        Dim lRow As DataRow = cSecUser.Row_Get("SELECT * FROM SecUser WHERE UserID = '" & Replace(Me.txtUserID.Text, "'", "''") & "'")

        If lRow Is Nothing Then
            MsgBox("Invalid user id")
            Exit Sub
        End If

        Dim lReadPassword As String = ""

        ' A NULL stored password stays as an empty string, so the old password box must then be
        ' empty.
        If lRow("PasswordEncrypted") IsNot DBNull.Value Then
            lReadPassword = cEncryption.Decrypt(lRow("PasswordEncrypted"), "")
        End If

        If lReadPassword <> txtOldPassword.Text Then
            MsgBox("Old password is incorrect")
            Exit Sub
        End If

        ' Takes the link from the database when the caller passed none, so the remote update below
        ' applies.
        If gXNetUserId = 0 And lRow("XNetUserId") <> 0 Then
            gXNetUserId = lRow("XNetUserId")
        End If

        ' Authenticates only when no token was supplied. A 503 closes the form, any other non-OK
        ' status shows the server message and closes, and OK keeps the ResponseModel as the token.
        ' A Nothing response leaves no token, so the remote update is skipped.
        If XNetLogin IsNot Nothing And lRow("XNetUserId") <> 0 And XNetToken Is Nothing Then
            lAuthResponse = XNetLogin.AuthenticateUser(XNetClient, XNetClientSecret, txtUserID.Text, txtOldPassword.Text, NavNetID)
            If lAuthResponse IsNot Nothing Then
                If lAuthResponse.StatusCode = HttpStatusCode.ServiceUnavailable Then
                    MsgBox("Unable to update password at this time")
                    Me.Close()
                    Exit Sub
                ElseIf lAuthResponse.StatusCode <> HttpStatusCode.OK Then
                    If lAuthResponse.ResponseModel.Message = "User does not exist" Then
                        MsgBox("Unable to update password at this time. User does not exist.")
                        Me.Close()
                    Else
                        If lAuthResponse.ResponseModel.Message = "Location not valid for user" Then
                            MsgBox("Unable to update password at this time. Location not valid for user.")
                            Me.Close()
                        Else
                            MsgBox("Unable to update password at this time." & vbCrLf & lAuthResponse.ResponseModel.Message & " - XNet")
                            Me.Close()
                        End If
                    End If
                    Exit Sub
                Else
                    XNetToken = lAuthResponse.ResponseModel
                End If
            End If
        End If

        ' If the remote update fails, the local password stays unchanged. The main form is told to
        ' ignore the password change and sign in again before this form closes.
        If XNetLogin IsNot Nothing And XNetToken IsNot Nothing And gXNetUserId <> 0 Then
            If Not XNetLogin.UpdatePassword(XNetToken, txtPassword.Text) Then
                MsgBox("Unable to update password at this time")

                cFrmMain2.FlgIgnorePasswordChange = True
                cFrmMain2.cmdSignIn_Click(Nothing, Nothing)
                Me.Close()
                Exit Sub
            End If
        End If


        ' An empty password is stored as NULL, matching the empty-string read at 171.
        If txtPassword.Text = "" Then
            lRow("PasswordEncrypted") = (DBNull.Value)
        Else
            lRow("PasswordEncrypted") = cEncryption.Encrypt(txtPassword.Text, "")
        End If
        lRow("PWLastChanged") = Now

        cSecUser.Update()

        MsgBox("Password changed.")
        ' The main form signs in with the new password it is handed here.
        cFrmMain2.txtPassword.Text = txtPassword.Text
        cFrmMain2.cmdSignIn_Click(Nothing, Nothing)

        PasswordChanged = True

        Me.Close()

    End Sub

    ''' <summary>
    ''' Requires at least 8 characters and at least three of four classes: upper case, lower case,
    ''' digit and other. For example, "abcd123!" passes with lower case, digit and other, while
    ''' "abcdefg1" fails with only two classes.
    ''' </summary>
    Private Function IsPasswordXNetStrong(ByVal pPassword As String) As Boolean
        Dim regex As System.Text.RegularExpressions.Regex = New System.Text.RegularExpressions.Regex("^((?=.*?[A-Z])(?=.*?[a-z])(?=.*?[0-9])|(?=.*?[A-Z])(?=.*?[a-z])(?=.*?[^a-zA-Z0-9])|(?=.*?[A-Z])(?=.*?[0-9])(?=.*?[^a-zA-Z0-9])|(?=.*?[a-z])(?=.*?[0-9])(?=.*?[^a-zA-Z0-9])).{8,}$")
        Dim match As System.Text.RegularExpressions.Match = regex.Match(pPassword)

        Return match.Success
    End Function


End Class
