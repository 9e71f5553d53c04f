Imports System.IO
Imports System.Net
Imports System.Web.Script.Serialization

Namespace XNetSimple
    ''' <summary>
    ''' Client of the XNet sign-in service. AuthenticateUser posts the client, user, password and
    ''' location as JSON to the address given to New; the answer is a token, a list of locations to
    ''' choose from, or the service's message with its status. It never returns Nothing: a service
    ''' that cannot be reached answers ServiceUnavailable.
    ''' </summary>
    Public Class XNetSimpleLoginManager
        ''' <summary>
        ''' Base address of the sign-in endpoint; UpdatePassword appends "/password" directly, so an
        ''' address ending in a slash would give a doubled slash.
        ''' </summary>
        Private _URL As String

        ''' <summary>
        ''' Result of AuthenticateUser: the HTTP status as received, except that an OK answer with
        ''' neither a token nor locations is reported as BadGateway, together with the parsed body.
        ''' </summary>
        Public Class HttpResponseModel
            Public StatusCode As HttpStatusCode
            ''' <summary>
            ''' Holds a TokenModel, a SelectLocationModel or a plain ResponseModel; callers tell
            ''' them apart by status code and by type.
            ''' </summary>
            Public ResponseModel As ResponseModel
        End Class

        Public Class ResponseModel
            ''' <summary>
            ''' Starts empty so Message is never Nothing when the service sends no "message" field.
            ''' </summary>
            Public Property Message As String = ""
        End Class

        Public Class TokenModel
            Inherits ResponseModel
            Public Property Token As String
        End Class

        Public Class SelectLocationModel
            Inherits ResponseModel
            ''' <summary>
            ''' Filled in the order the service lists the locations.
            ''' </summary>
            Public Property SelectLocation As New List(Of LocationDataModel)
        End Class

        Public Class LocationDataModel
            Public Property Nav_Id As String
            Public Property Name As String

            ''' <summary>
            ''' Returning Name lets a list control show a location directly when instances are added
            ''' as items.
            ''' </summary>
            Public Overrides Function ToString() As String
                Return Name
            End Function
        End Class

        Public Sub New(ByVal pURL As String)
            _URL = pURL
        End Sub

        ''' <summary>
        ''' A "token" key wins over "locations" when both are present. Any other answer goes to the
        ''' message branch, including a reachable service whose body could not be read as JSON.
        ''' </summary>
        Public Function AuthenticateUser(ByVal pClient As String, ByVal pClientSecret As String, ByVal pUserID As String, ByVal pPassword As String, ByVal pLocationId As String) As HttpResponseModel
            Dim tmpBody As New Dictionary(Of String, String) From {
                {"client_id", pClient}, {"client_secret", pClientSecret}, {"username", pUserID},
                {"password", pPassword}, {"location_id", pLocationId}}
            Dim tmpRsp As New HttpResponseModel
            ' Post sets StatusCode through its ByRef argument and always returns a dictionary, so
            ' the ContainsKey calls below never see Nothing.
            Dim tmpJson As Dictionary(Of String, Object) = Post(_URL, Nothing, tmpBody, tmpRsp.StatusCode)

            If tmpRsp.StatusCode = HttpStatusCode.OK AndAlso tmpJson.ContainsKey("token") Then
                tmpRsp.ResponseModel = New TokenModel With {.Token = tmpJson("token")}
            ElseIf tmpRsp.StatusCode = HttpStatusCode.OK AndAlso tmpJson.ContainsKey("locations") Then
                Dim tmpLocations As New SelectLocationModel
                ' Each element must be a JSON object with Nav_Id and Name fields; a missing field
                ' raises KeyNotFoundException here.
                For Each tmpItem As Dictionary(Of String, Object) In tmpJson("locations")
                    tmpLocations.SelectLocation.Add(New LocationDataModel With {.Nav_Id = tmpItem("Nav_Id"), .Name = tmpItem("Name")})
                Next
                tmpRsp.ResponseModel = tmpLocations
            Else
                ' A 200 with an unknown body becomes BadGateway so callers that treat OK as
                ' success do not accept it; non-OK codes pass through unchanged. Example:
                ' {"message":"x"} with 200 gives BadGateway and Message "x".
                If tmpRsp.StatusCode = HttpStatusCode.OK Then tmpRsp.StatusCode = HttpStatusCode.BadGateway
                tmpRsp.ResponseModel = New ResponseModel With {.Message = If(tmpJson.ContainsKey("message"), tmpJson("message"), "")}
            End If
            Return tmpRsp
        End Function

        Public Function UpdatePassword(ByVal pToken As TokenModel, ByVal pNewPassword As String) As Boolean
            Dim tmpStatus As HttpStatusCode
            ' The token goes into a Bearer header; the response body is ignored and only the
            ' status decides the result.
            Post(_URL & "/password", pToken.Token, New Dictionary(Of String, String) From {{"password", pNewPassword}}, tmpStatus)
            Return tmpStatus = HttpStatusCode.OK
        End Function

        Private Function Post(ByVal pURL As String, ByVal pToken As String, ByVal pBody As Dictionary(Of String, String), ByRef pStatus As HttpStatusCode) As Dictionary(Of String, Object)
            Dim tmpSerializer As New JavaScriptSerializer
            Dim tmpResponse As HttpWebResponse = Nothing
            Dim tmpReq As HttpWebRequest = WebRequest.Create(pURL)
            tmpReq.Method = "POST"
            tmpReq.ContentType = "application/json"
            tmpReq.Timeout = 15000
            ' A Nothing token compares equal to "" in Visual Basic, so AuthenticateUser's call
            ' sends no Authorization header.
            If pToken <> "" Then tmpReq.Headers.Add("Authorization", "Bearer " & pToken)
            Try
                Using tmpWriter As New StreamWriter(tmpReq.GetRequestStream())
                    tmpWriter.Write(tmpSerializer.Serialize(pBody))
                End Using
                ' GetResponse throws WebException for 4xx and 5xx statuses; the catch keeps the
                ' attached response so its status and body are still read.
                tmpResponse = tmpReq.GetResponse()
            Catch ex As WebException
                tmpResponse = ex.Response
            End Try
            ' No response object means no HTTP answer arrived at all (connection failure or the
            ' 15-second timeout). This is reported as ServiceUnavailable with a fixed message.
            If tmpResponse Is Nothing Then
                pStatus = HttpStatusCode.ServiceUnavailable
                Return New Dictionary(Of String, Object) From {{"message", "Service unavailable"}}
            End If
            pStatus = tmpResponse.StatusCode
            Using tmpReader As New StreamReader(tmpResponse.GetResponseStream())
                Try
                    ' A body that is empty, deserializes to null or is not a JSON object yields an
                    ' empty dictionary instead of an exception.
                    Return If(tmpSerializer.Deserialize(Of Dictionary(Of String, Object))(tmpReader.ReadToEnd()), New Dictionary(Of String, Object))
                Catch ex As Exception
                    Return New Dictionary(Of String, Object)
                End Try
            End Using
        End Function
    End Class
End Namespace
