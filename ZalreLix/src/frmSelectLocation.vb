Imports ZalreLix.XNetSimple.XNetSimpleLoginManager

''' <summary>
''' Lists the Locations that the sign-in service offers; SelectedLocation is the one chosen with OK.
''' </summary>
Public Class frmSelectLocation
    Inherits Form

    ''' <summary>
    ''' Locations must be set before the form is shown: the Load handler adds all of its entries to
    ''' the list, so a Nothing list throws there.
    ''' </summary>
    Public Locations As List(Of LocationDataModel)
    Public SelectedLocation As LocationDataModel
    Friend WithEvents lstLocations As New ListBox With {.Dock = DockStyle.Fill, .Font = New Font("Arial", 10)}
    Friend WithEvents cmdOK As New Button With {.Text = "OK", .Dock = DockStyle.Bottom}

    Public Sub New()
        Text = "Select Location"
        ClientSize = New Size(320, 260)
        FormBorderStyle = FormBorderStyle.FixedDialog
        Controls.Add(lstLocations)
        Controls.Add(cmdOK)
        AcceptButton = cmdOK
    End Sub

    Private Sub frmSelectLocation_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        lstLocations.Items.AddRange(Locations.ToArray())
        ' Selecting the first entry lets OK or Enter return a location at once, without a click in
        ' the list.
        If lstLocations.Items.Count > 0 Then lstLocations.SelectedIndex = 0
    End Sub

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click, lstLocations.DoubleClick
        ' With an empty list SelectedItem is Nothing, so SelectedLocation stays Nothing; closing
        ' by the title bar skips this handler and leaves it unchanged too.
        SelectedLocation = lstLocations.SelectedItem
        Close()
    End Sub
End Class
