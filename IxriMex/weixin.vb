Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System
Imports System.Data.OleDb

Module weixin

    ''' <summary>
    ''' Reads the whole body as UTF-8. There is no catch here, so a network or HTTP error passes up
    ''' through GetToken to the caller of send_template_msg.
    ''' </summary>
    Private Function HttpGetData(ByVal url As String) As String
        Dim myHttpWebRequest As System.Net.HttpWebRequest = System.Net.WebRequest.Create(url)
        myHttpWebRequest.Method = "GET"
        Dim myResponse As New IO.StreamReader(myHttpWebRequest.GetResponse().GetResponseStream(), System.Text.Encoding.UTF8)
        Dim retString As String = myResponse.ReadToEnd()
        ' Closing the reader closes the response and frees its connection.
        myResponse.Close()
        Return retString
    End Function
    ''' <summary>
    ''' Posts the string as a UTF-8 body. Any failure yields String.Empty, which DeserializeObject
    ''' turns into Nothing, and send_template_msg then returns False.
    ''' </summary>
    Private Function HttpPostData(ByVal url As String, ByVal data As String) As String
        Dim encoding As System.Text.Encoding = System.Text.Encoding.UTF8
        ''指定编码为 UTF8
        Dim bys As Byte() = encoding.GetBytes(data)
        Try
            Dim myRequest As System.Net.HttpWebRequest = System.Net.WebRequest.Create(url)
            ' A new CookieContainer for each request, so no cookies carry over between calls.
            myRequest.CookieContainer = New System.Net.CookieContainer()
            myRequest.AllowAutoRedirect = True
            myRequest.Method = "POST"
            myRequest.ContentType = "application/x-www-form-urlencoded"
            myRequest.ContentLength = bys.Length
            Dim newStream As IO.Stream = myRequest.GetRequestStream()
            newStream.Write(bys, 0, bys.Length)
            newStream.Close()

            Dim myResponse As System.Net.HttpWebResponse = myRequest.GetResponse()
            Dim myResponseStream As IO.Stream = myResponse.GetResponseStream()
            Dim myStreamReader As New IO.StreamReader(myResponseStream, encoding)
            Dim retString As String = myStreamReader.ReadToEnd()
            myStreamReader.Close()
            myResponse.Close()

            Return retString
        Catch e As Exception
        End Try
        Return String.Empty
    End Function
    ''' <summary>
    ''' Cached access token and the time it was obtained; GetToken keeps both in step.
    ''' </summary>
    Dim token As String
    Dim token_time As DateTime

    ''' <summary>
    ''' Reuses the cached token while it is under 7100 seconds old. On first use token_time still
    ''' holds its default value, so the age test fails and a new token is requested even if the INI
    ''' holds one.
    ''' </summary>
    Private Function GetToken()
        Dim accesstoken As String
        Try
            If token = "" Then token = RWStr2INI("Server", "Token", "", False, "")
            If Not token = "" Then
                ' For example, a token fetched at 10:00:00 is reused until just before 11:58:20.
                ' Math.Abs means a clock set backwards is measured the same way.
                If Math.Abs(DateDiff("s", token_time, Now)) < 7100 Then
                    Return token
                End If
            End If
        Catch ex As Exception

        End Try


        ' The application's id and secret are settings, not part of the program.
        Dim appid = RWStr2INI("WeiXin", "AppId")
        Dim secret = RWStr2INI("WeiXin", "AppSecret")
        Dim url = "https://api.weixin.qq.com/cgi-bin/token?grant_type=client_credential&appid=" + appid + "&secret=" + secret
        Dim res = HttpGetData(url)
        Dim obj As JObject = JsonConvert.DeserializeObject(res)
        ' An error reply has no access_token: no token then.
        accesstoken = obj("access_token")?.ToString()
        ' A missing access_token leaves accesstoken as Nothing, which VB counts as equal to "".
        ' The cache is then left as it was, and the caller sees "" and returns False.
        If Not accesstoken = "" Then
            token = accesstoken
            token_time = Now
            RWStr2INI("Server", "Token", accesstoken, True, "")
        End If
        Return accesstoken
    End Function
    ''' <summary>
    ''' Sends a template message built from templatedata's template_id and data, shaped as
    ''' DataTemplate1 makes them. Returns True only when the reply's errcode is 0, and False when
    ''' there is no token or no reply.
    ''' </summary>
    Public Function send_template_msg(ByVal touser As String, ByVal templatedata As JObject, Optional url As String = "", Optional topcolor As String = "#7B68EE")
        Dim tok As String = GetToken()
        If tok = "" Then
            Return False
        End If
        Dim message = New JObject(
                        New JProperty("touser", touser),
                        New JProperty("template_id", templatedata.Item("template_id")),
                        New JProperty("url", url),
                        New JProperty("topcolor", topcolor),
                        New JProperty("data", templatedata.Item("data"))
                    )

        Dim strMesg As String = JsonConvert.SerializeObject(message)
        Dim url1 = "https://api.weixin.qq.com/cgi-bin/message/template/send?access_token=" + tok
        Dim respContent = HttpPostData(url1, strMesg)
        Dim jsonObj As JObject = JsonConvert.DeserializeObject(respContent)
        ' A failed post returns no text, so nothing was sent.
        If jsonObj Is Nothing Then Return False
        Dim errCode = jsonObj("errcode").ToString()
        ' The errcode string is converted to a number for this comparison: "0" gives True, and for
        ' example "40001" gives False.
        If errCode = 0 Then Return True Else Return False
    End Function
    ''' <summary>
    ''' Each of the four fields carries a value and a display colour. Any exception returns Nothing
    ''' instead of a template.
    ''' </summary>
    Public Function DataTemplate1(ByVal name As String, ByVal cardno As String, ByVal ctime As String, ByVal Unit As String) As JObject
        Try
            Dim data = New JObject(
                            New JProperty("name", New JObject(New JProperty("value", name), New JProperty("color", "#FF0000"))),
                            New JProperty("cardno", New JObject(New JProperty("value", cardno), New JProperty("color", "#C4C400"))),
                            New JProperty("ctime", New JObject(New JProperty("value", ctime), New JProperty("color", "#0000FF"))),
                            New JProperty("Unit", New JObject(New JProperty("value", Unit), New JProperty("color", "#008000")))
            )
            Dim templ = New JObject(
                        New JProperty("data", data),
                        New JProperty("template_id", "<TEMPLATE_ID>")
                    )
            Return templ
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    '   =========================================================================================================
    '   数据库操作过程
    '   =========================================================================================================
    Dim mysqlcn As String
    ''' <summary>
    ''' Builds the connection string from the INI on the first call and keeps it for the life of the
    ''' process, so INI changes made later are not seen.
    ''' </summary>
    Private Function getmysqlcn() As String
        Try
            If Not mysqlcn = "" Then Return mysqlcn
        Catch ex As Exception

        End Try

        ' The database's address and login are settings, not part of the program.
        Dim server = RWStr2INI("MySql", "Server")
        Dim userid = RWStr2INI("MySql", "UserId")
        Dim pwd = RWStr2INI("MySql", "Password")
        Dim catalog = RWStr2INI("MySql", "Database")
        ' stmt runs SET NAMES UTF8 when each connection opens, so text is exchanged as UTF-8.
        Dim constr = "DRIVER={MySQL ODBC 5.1 Driver};SERVER=" + server + ";DATABASE=" + catalog + ";UID=" + userid + ";PWD=" + pwd + ";OPTION=3;stmt=SET NAMES UTF8"
        mysqlcn = constr

        Return mysqlcn
    End Function

    Public Sub sendToWeiXin(ByVal McuId As UInt16, ByVal Card As String, ByVal dt As Date, ByVal tg As Integer)

    End Sub

End Module
