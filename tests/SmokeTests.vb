Imports Xunit

''' <summary>Each program's main window is created and shown without an error.</summary>
Public Class SmokeTests
    <Fact>
    Public Sub ZalreLixMainWindowOpens()
        UI.Reset()
        Using tmpForm As New ZalreLix.frmMain2
            tmpForm.Show()
            ' Half a second of pumping lets the window's load events run before Visible is
            ' checked.
            UI.Pump(0.5)
            Assert.True(tmpForm.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub VelnoVikMainWindowOpens()
        UI.Reset()
        ' The INI lists one connection, Dev, under CNNS with its own section, which the
        ' connections list must show as its first row.
        IO.File.WriteAllText(IO.Path.Combine(Application.StartupPath, "Mellafen.INI"), "[MELLAFEN]" & vbCrLf & "CNN=server=a;database=b;User ID=c;Password=d" & vbCrLf & "[CNNS]" & vbCrLf & "SERVER=Dev" & vbCrLf & "[Dev]" & vbCrLf & "CNN=server=a;database=b;User ID=c;Password=d")
        Using tmpForm As New VelnoVik.frmConnections
            tmpForm.Show()
            UI.Pump(0.5)
            Assert.True(tmpForm.Visible)
            Assert.Equal("Dev", tmpForm.lvwCNN.Items(0).Text)
        End Using
    End Sub

    <Fact>
    Public Sub BelriVelMainWindowOpens()
        UI.Reset()
        ' Here Show alone is checked, with no pumping and no INI written.
        Using tmpForm As New BelriVel.frmMain2
            tmpForm.Show()
            Assert.True(tmpForm.Visible)
        End Using
    End Sub
End Class
