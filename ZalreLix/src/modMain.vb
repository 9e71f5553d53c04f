Imports System.Net

Module modMain
    Public cINI As New clsIni
    Public cErrCtl As New clsErrCtl
    Public cFrmMain As frmMain
    Public cFrmMain2 As frmMain2
    Public gFolder As String

    Private _URL As String = "https://webservices2.example/"

    ''' <summary>
    ''' Asks the sign-in service for an access_token with the user's name and password.
    ''' </summary>
    Public Function BuildTokenRequest(ByVal pUserID As String, ByVal pPassword As String) As HttpWebRequest
        Dim tmpBody As Byte() = Text.Encoding.UTF8.GetBytes("grant_type=password&username=" & Uri.EscapeDataString(pUserID) & "&password=" & Uri.EscapeDataString(pPassword))
        Dim tmpReq As HttpWebRequest = WebRequest.Create(_URL & "token")
        tmpReq.Method = "POST"
        tmpReq.ContentType = "application/x-www-form-urlencoded"
        tmpReq.Timeout = 15000
        Using tmpStream = tmpReq.GetRequestStream()
            tmpStream.Write(tmpBody, 0, tmpBody.Length)
        End Using
        Return tmpReq
    End Function

    ''' <summary>
    ''' Asks the web service, with the sign-in token, for the database connection strings.
    ''' </summary>
    Public Function BuildGetConnectionStringRequest(ByVal pToken As String) As HttpWebRequest
        Dim tmpReq As HttpWebRequest = WebRequest.Create(_URL & "connectionstrings")
        tmpReq.Method = "GET"
        tmpReq.Timeout = 15000
        tmpReq.Headers.Add("Authorization", "Bearer " & pToken)
        Return tmpReq
    End Function
End Module
