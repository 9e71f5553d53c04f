' Stand-in for the Navigator (SMXNAV.DLL), which cannot be had here. BelriVel loads it by reflection
' from the Programs table, creates SMXNAV.SMXNAV(its sign-on form, True) and calls BELRIVEL_SIGNON.
' It shows a window naming the user and the location; closing that window ends the program.
Public Class SMXNAV
    Public Window As Form

    Public Sub New(ByVal pSignOn As Object, ByVal pFlag As Boolean)
    End Sub

    'BelriVel hands on four values; the fourth is left empty by the sign-on.
    Public Sub BELRIVEL_SIGNON(ByVal pUserID As String, ByVal pPassword As String, ByVal pLocation As String, ByVal pOther As Object)
        Window = New Form With {.Text = "Mellafen Clinical Navigator", .Size = New Drawing.Size(480, 200), .Name = "SMXNAV"}
        Window.Controls.Add(New Label With {.Dock = DockStyle.Fill, .TextAlign = Drawing.ContentAlignment.MiddleCenter,
            .Text = "Navigator signed on: " & pUserID & " at " & pLocation})
        AddHandler Window.FormClosed, Sub() Application.Exit()
        Window.Show()
    End Sub
End Class
