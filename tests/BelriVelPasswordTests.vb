Imports Xunit
Imports BelriVel

''' <summary>frmPasswordChange from the sign-on's change-password button.</summary>
Public Class BelriVelPasswordTests
    <Fact>
    Public Sub ChangePasswordChecksEachRuleThenSavesAndSignsIn()
        Db.AddUser("CHANGER", "Old1!pass")
        ' PWLastChanged is taken from the server clock, so the check at the end compares against a
        ' value the server wrote.
        Db.Exec("UPDATE SecUser SET PWLastChanged = GETDATE() WHERE UserID = 'CHANGER'") 'a time the server set, as the sample's
        ' A history row for Used1!pass makes that password the one the reuse rule must refuse.
        Db.Exec("INSERT INTO SecPrevPass (UserID, DateTime, PasswordEncrypted) VALUES ('CHANGER', @p0, @p1)", Now, Db.Encrypted("Used1!pass"))
        Dim tmpAnswers As New List(Of String)
        Dim tmpStrength As New List(Of Integer)
        Dim tmpChanged As Boolean
        Using tmpForm = BelriVelSignOnTests.OpenSignOn()
            tmpForm.txtUserID.Text = "CHANGER"
            UI.OnDialog = Sub(d)
                              Dim tmpChange = CType(d, frmPasswordChange)
                              ' Strength is read after each text. "short" scores 0, eight
                              ' lower-case letters 1, adding a digit 2, and adding an upper-case
                              ' letter and a symbol 3, as asserted below.
                              For Each tmpText In {"short", "abcdefgh", "abcdefg1", "Abcdef1!"}
                                  tmpChange.txtPassword.Text = tmpText
                                  tmpStrength.Add(tmpChange.gPasswordStrength)
                              Next
                              ' Seven tries, each expected to hit the next refusal in the message
                              ' list below. Only the last is valid, so the stored password stays
                              ' Old1!pass until then. The fourth try has a wrong old password yet
                              ' gets the same-as-old message, so that rule is checked before the
                              ' old password.
                              For Each tmpTry In {({"Old1!pass", "", ""}), ({"Old1!pass", "New1!pass", "Other1!x"}), ({"Old1!pass", "abcdefgh", "abcdefgh"}),
                                                  ({"New1!pass", "New1!pass", "New1!pass"}), ({"Old1!pass", "Used1!pass", "Used1!pass"}),
                                                  ({"Wrong1!x", "New1!pass", "New1!pass"}), ({"Old1!pass", "New1!pass", "New1!pass"})}
                                  tmpChange.txtOldPassword.Text = tmpTry(0)
                                  tmpChange.txtPassword.Text = tmpTry(1)
                                  tmpChange.txtConfirmPassword.Text = tmpTry(2)
                                  tmpChange.cmdSave.PerformClick()
                                  tmpAnswers.Add(UI.Messages.LastOrDefault())
                              Next
                              ' PasswordChanged is read inside the handler while the dialog object
                              ' is still in hand.
                              tmpChanged = tmpChange.PasswordChanged
                          End Sub
            ' The assertions after this click run only once the handler has finished, since the
            ' button opens the dialog.
            tmpForm.cmdChangePassword.PerformClick()
            Assert.Equal({0, 1, 2, 3}, tmpStrength)
            Assert.Equal({"Password must be at least 6 characters.", "Passwords are not the same!",
                          "Password is not secure enough!" & vbCrLf & vbCrLf & "Try using a mix of letters, numbers, and/or special characters.",
                          "New password cannot be the same as the old password.", "Password has been used previously",
                          "Old password is incorrect", "Password changed."}, tmpAnswers)
            Assert.True(tmpChanged)
            Assert.Equal("New1!pass", Db.Decrypted("CHANGER"))
            Assert.True(Now.Subtract(CDate(Db.Exec("SELECT PWLastChanged FROM SecUser WHERE UserID = 'CHANGER'"))).TotalMinutes < 5)
            ' After a successful change the sign-on goes on to sign in, and the Navigator shows
            ' CHANGER at MAIN, the location AddUser gives.
            Assert.Equal("Navigator signed on: CHANGER at MAIN", BelriVelSignOnTests.NavigatorShown())
        End Using
    End Sub

    <Fact>
    Public Sub ChangePasswordForAnUnknownUser()
        Using tmpForm = BelriVelSignOnTests.OpenSignOn()
            tmpForm.txtUserID.Text = "GHOST"
            UI.OnDialog = Sub(d)
                              Dim tmpChange = CType(d, frmPasswordChange)
                              tmpChange.txtOldPassword.Text = "x"
                              tmpChange.txtPassword.Text = "New1!pass"
                              tmpChange.txtConfirmPassword.Text = "New1!pass"
                              tmpChange.cmdSave.PerformClick()
                              ' Saving fails for an unknown user and leaves the dialog open, so
                              ' the handler closes it itself.
                              tmpChange.Close()
                          End Sub
            tmpForm.cmdChangePassword.PerformClick()
            Assert.Equal("Invalid user id", UI.Messages.Last())
        End Using
    End Sub
End Class
