Imports System.Text
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Net
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq


Module weixin
    ''' <summary>
    ''' Set only when a token is fetched. Until then it holds DateTime's default, so GetToken's age
    ''' check fails and a fetch follows.
    ''' </summary>
    Dim lastgettoken As DateTime
    ''' <summary>
    ''' Per-run caches: mysqlcn for getmysqlcn and token_int for GetToken.
    ''' </summary>
    Dim mysqlcn As String, token_int As String
    ''' <summary>
    ''' Has no Try, so a network or HTTP error throws to the caller; GetToken calls it outside its
    ''' own Try.
    ''' </summary>
    Private Function HttpGetData(ByVal url As String) As String
        Dim request As HttpWebRequest = WebRequest.Create(url)
        request.Method = "GET"
        Dim streamReader As New StreamReader(request.GetResponse.GetResponseStream, System.Text.Encoding.UTF8)
        Dim HTML As String = streamReader.ReadToEnd
        ' Closing the reader closes the response and frees its connection.
        streamReader.Close()
        Return HTML
    End Function
    ''' <summary>
    ''' Posts data as UTF-8 and returns the reply text, or String.Empty on any failure.
    ''' </summary>
    Private Function HttpPostData(ByVal url As String, ByVal data As String) As String
        Dim enc As System.Text.Encoding = System.Text.Encoding.UTF8
        Dim postData As Byte() = enc.GetBytes(data)
        Try
            Dim request As HttpWebRequest = WebRequest.Create(url)
            request.CookieContainer = New CookieContainer()
            request.AllowAutoRedirect = True
            request.Method = "POST"
            request.ContentType = "application/x-www-form-urlencoded"
            request.ContentLength = postData.Length
            Dim newStream As Stream = request.GetRequestStream
            newStream.Write(postData, 0, postData.Length)
            newStream.Close()
            Dim myResponse As HttpWebResponse = request.GetResponse()
            Dim ReceiveStream As Stream = myResponse.GetResponseStream()
            Dim reader As StreamReader = New StreamReader(ReceiveStream, enc)
            Dim result As String = reader.ReadToEnd
            reader.Close()
            myResponse.Close()
            Return result
        Catch ex As Exception

        End Try
        Return String.Empty
    End Function
    ''' <summary>
    ''' Reuses the cached token while it is under 7100 s old: at 7099 s it is reused, at 7100 s it
    ''' is fetched again. Otherwise it asks the token endpoint, then caches and persists a non-empty
    ''' result. The return type is untyped (Object).
    ''' </summary>
    Private Function GetToken()
        Dim HTML As String, token As String
        Dim appid As String, secret As String, url As String
        Try
            ' The INI copy is read only while token_int is empty, so once per run unless no fetch
            ' has yet succeeded.
            If token_int = "" Then token_int = DataManage.RWStr2INI("Server", "Token", "", False, "")
            If token_int <> "" Then
                If Math.Abs(DateDiff("s", lastgettoken, Now)) < 7100 Then
                    Return token_int
                End If
            End If
        Catch ex As Exception

        End Try
        ' The application's id and secret are settings, not part of the program.
        appid = DataManage.RWStr2INI("WeiXin", "AppId", "", False, "")
        secret = DataManage.RWStr2INI("WeiXin", "AppSecret", "", False, "")
        url = "https://api.weixin.qq.com/cgi-bin/token?grant_type=client_credential&appid=" & appid & "&secret=" & secret
        HTML = HttpGetData(url)
        Dim jd As JObject = JsonConvert.DeserializeObject(HTML)
        ' An error reply has no access_token: no token then.
        token = jd("access_token")?.ToString
        ' If access_token is absent, token is Nothing. VB compares Nothing as equal to "", so
        ' nothing is cached, and send_template_msg sees "" and returns False.
        If token <> "" Then
            token_int = token
            lastgettoken = Now
            DataManage.RWStr2INI("Server", "Token", token, True, "")
        End If
        Return token
    End Function
    ''' <summary>
    ''' Expects templatedata shaped like DataTemplate1's result (template_id and data). Returns True
    ''' only when the reply's errcode is 0, and False when there is no token or no reply.
    ''' </summary>
    Public Function send_template_msg(ByVal touser As String, ByVal templatedata As JObject, Optional ByVal url As String = "", Optional ByVal topcolor As String = "#7B68EE")
        Dim token As String = GetToken()
        If token = "" Then Return False
        Dim postData As JObject = New JObject(New JProperty("touser", touser),
                                              New JProperty("template_id", templatedata("template_id")),
                                              New JProperty("url", url),
                                              New JProperty("topcolor", topcolor),
                                              New JProperty("data", templatedata("data")))
        Dim jsondata As String = JsonConvert.SerializeObject(postData)
        Dim url2 As String = "https://api.weixin.qq.com/cgi-bin/message/template/send?access_token=" & token
        Dim postResult As String = HttpPostData(url2, jsondata)
        Dim jresult As JObject = JsonConvert.DeserializeObject(postResult)
        ' A failed post returns no text, so nothing was sent.
        If jresult Is Nothing Then Return False
        ' errcode's text is compared with 0, which VB converts numerically, so "0" passes.
        If jresult("errcode").ToString = 0 Then Return True
        Return False
    End Function
    ''' <summary>
    ''' Builds the object send_template_msg reads: four fields, each a value with a fixed display
    ''' color, plus template_id. Returns Nothing if building fails.
    ''' </summary>
    Public Function DataTemplate1(ByVal name As String, ByVal cardno As String, ByVal ctime As String, ByVal Unit As String) As JObject
        Try
            Dim jdata As New JObject(New JProperty("name", New JObject(New JProperty("value", name), New JProperty("color", "#FF0000"))),
                                     New JProperty("cardno", New JObject(New JProperty("value", cardno), New JProperty("color", "#C4C400"))),
                              New JProperty("ctime", New JObject(New JProperty("value", ctime), New JProperty("color", "#0000FF"))),
                              New JProperty("Unit", New JObject(New JProperty("value", Unit), New JProperty("color", "#008000"))))
            Dim jfinal As New JObject(New JProperty("data", jdata), New JProperty("template_id", "YOUR_TEMPLATE_ID"))
            Return jfinal
        Catch ex As Exception

        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Built once from the MySql section of the INI and then cached. The built string is never
    ''' empty, so INI changes made later in the same run are not picked up.
    ''' </summary>
    Private Function getmysqlcn() As String
        Dim mysqls As String, mysqluid As String, mysqlpwd As String, mysqldb As String
        Try
            If mysqlcn <> "" Then Return mysqlcn
        Catch ex As Exception

        End Try
        ' The database's address and login are settings, not part of the program.
        mysqls = DataManage.RWStr2INI("MySql", "Server", "", False, "")
        mysqluid = DataManage.RWStr2INI("MySql", "UserId", "", False, "")
        mysqlpwd = DataManage.RWStr2INI("MySql", "Password", "", False, "")
        mysqldb = DataManage.RWStr2INI("MySql", "Database", "", False, "")
        mysqlcn = "DRIVER={MySQL ODBC 5.1 Driver};SERVER=" & mysqls & ";DATABASE=" & mysqldb & ";UID=" & mysqluid & ";PWD=" & mysqlpwd & ";OPTION=3;stmt=SET NAMES UTF8"
        Return mysqlcn
    End Function
    Public Sub sendToWeiXin(ByVal McuId As Integer, ByVal Card As String, ByVal dt As DateTime, ByVal tg As Integer)

    End Sub

End Module
