Imports Xunit
Imports BelriVel

''' <summary>The Navigator sign-on with XNet configured: the XNet stand-in answers first, the local password after.</summary>
Public Class BelriVelXNetTests
    ''' <summary>
    ''' Each call opens a fresh sign-on and returns the Navigator's text when one opened, otherwise
    ''' the status label.
    ''' </summary>
    Private Function SignInOnce(pUser As String, pPassword As String) As String
        Using tmpForm = BelriVelSignOnTests.OpenSignOn()
            Dim tmpStatus = BelriVelSignOnTests.SignIn(tmpForm, pUser, pPassword)
            Return If(BelriVelSignOnTests.NavigatorShown(), tmpStatus)
        End Using
    End Function

    <Fact>
    Public Sub XNetSignInStoresThePasswordAndFallsBackToTheLocalOne()
        Db.StartXNet()
        Db.AddUser("XUSER", "LocalOld1!")
        Db.AddUser("XLOCAL", "Local1!pass")
        Db.AddUser("ELSEWHERE", "Else1!pass")
        ' All three users get XNetUserId 5, so each one is first put to the XNet service.
        Db.Exec("UPDATE SecUser SET XNetUserId = 5 WHERE UserID IN ('XUSER', 'XLOCAL', 'ELSEWHERE')")
        ' These Config rows switch XNet on; the Finally below removes them so that other tests
        ' sign in locally.
        Db.Exec("INSERT INTO Config (Type, Value) VALUES ('XNETCLIENT', 'NAVCLIENT'), ('XNETCLIENTSECRET', 'NAVSECRET'), ('NAVNETID', '7')")
        Try
            ' While XNet answers, a correct local password is refused with XNet's message.
            Assert.Equal("The user name or password is incorrect - XNet", SignInOnce("XUSER", "LocalOld1!"))
            ' The XNet password signs in and is then stored as the local one, as the next line
            ' checks.
            Assert.Equal("Navigator signed on: XUSER at MAIN", SignInOnce("XUSER", "XNetPass1!"))
            Assert.Equal("XNetPass1!", Db.Decrypted("XUSER"))
            'User does not exist, Location not valid for user: the local password decides
            Assert.Equal("Navigator signed on: XLOCAL at MAIN", SignInOnce("XLOCAL", "Local1!pass"))
            Assert.Equal("Navigator signed on: ELSEWHERE at MAIN", SignInOnce("ELSEWHERE", "Else1!pass"))
            'the password changed on the sign-on changes the XNet password too
            Using tmpForm = BelriVelSignOnTests.OpenSignOn()
                tmpForm.txtUserID.Text = "XUSER"
                UI.OnDialog = Sub(d)
                                  Dim tmpChange = CType(d, frmPasswordChange)
                                  tmpChange.txtOldPassword.Text = "XNetPass1!"
                                  tmpChange.txtPassword.Text = "XNetNew1!x"
                                  tmpChange.txtConfirmPassword.Text = "XNetNew1!x"
                                  tmpChange.cmdSave.PerformClick()
                              End Sub
                tmpForm.cmdChangePassword.PerformClick()
                Assert.Equal("Password changed.", UI.Messages.Last())
                BelriVelSignOnTests.NavigatorShown()
            End Using
            ' The local password is overwritten, so the sign-in below can only succeed through
            ' XNet.
            Db.Exec("UPDATE SecUser SET PasswordEncrypted = @p0 WHERE UserID = 'XUSER'", Db.Encrypted("LocalOnly1!"))
            Assert.Equal("Navigator signed on: XUSER at MAIN", SignInOnce("XUSER", "XNetNew1!x"))
            'the service cannot be reached: the local password decides
            Process.Start("pkill", "-f XNetStub.exe").WaitForExit()
            ' The sign-in two steps back stored XNetNew1!x locally, as the earlier one did, so the
            ' local check accepts it with XNet stopped.
            Assert.Equal("Navigator signed on: XUSER at MAIN", SignInOnce("XUSER", "XNetNew1!x"))
        Finally
            Db.Exec("DELETE FROM Config WHERE Type IN ('XNETCLIENT', 'XNETCLIENTSECRET', 'NAVNETID')")
        End Try
    End Sub
End Class
