' Stand-in for the remote web services the proxies of 003/012 (TSStartUp), 004 (iSetup TSStartUp) and
' 005 (SmsServer_wsdl) call. Listens on http://127.0.0.1:<port>/ (first argument, default 8089).
' - TSStartUp (any path holding "TSStartup"): the licence and registration service. It always refuses:
'   every call gets a SOAP fault, as when no registration is to be had.
' - SmsServer (any other path): a small SMS gateway without a network. UserLoginIn checks that user
'   name and password are given and answers a user id (or -1); UserSendMessage appends the message
'   to SmsSent.txt beside this program; UserLoginOut answers 0.
' - The two weather services of 016 (getWeatherbyCityName, namespaces http://WebXml.com.cn/ and
'   http://tempuri.org/): without a network there is no forecast, so every city gets the same fixed day
'   ("晴", 20℃/10℃, "微风"), laid out as each service lays out its string array.
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Xml
Imports System.Security

Public Module WebServices

    Private ReadOnly oUsers As New Dictionary(Of Integer, String)

    Public Sub Main(ByVal args As String())
        Dim iPort As Integer = If(args.Length > 0, CInt(args(0)), 8089)
        Dim oListener As New HttpListener
        oListener.Prefixes.Add("http://127.0.0.1:" & iPort & "/")
        oListener.Start()
        Console.WriteLine("web services on http://127.0.0.1:" & iPort & "/")
        Do
            Dim oContext = oListener.GetContext()
            Dim sRequest As String
            Using oReader As New StreamReader(oContext.Request.InputStream, Encoding.UTF8)
                sRequest = oReader.ReadToEnd()
            End Using
            Dim sBody As String
            Try
                If oContext.Request.Url.AbsolutePath.IndexOf("TSStartup", StringComparison.OrdinalIgnoreCase) >= 0 Then
                    Throw New ApplicationException("registration refused")
                End If
                sBody = If(sRequest.Contains("getWeatherbyCityName"), PWeatherCall(sRequest), PSmsCall(sRequest))
                oContext.Response.StatusCode = 200
            Catch ex As Exception
                sBody = "<soap:Fault><faultcode>soap:Server</faultcode><faultstring>" & SecurityElement.Escape(ex.Message) & "</faultstring></soap:Fault>"
                oContext.Response.StatusCode = 500
            End Try
            Dim bOut = Encoding.UTF8.GetBytes("<?xml version=""1.0"" encoding=""utf-8""?><soap:Envelope xmlns:soap=""http://schemas.xmlsoap.org/soap/envelope/"" xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"" xmlns:xsd=""http://www.w3.org/2001/XMLSchema""><soap:Body soap:encodingStyle=""http://schemas.xmlsoap.org/soap/encoding/"">" & sBody & "</soap:Body></soap:Envelope>")
            oContext.Response.ContentType = "text/xml; charset=utf-8"
            oContext.Response.OutputStream.Write(bOut, 0, bOut.Length)
            oContext.Response.Close()
        Loop
    End Sub

    ' getWeatherbyCityName (document/literal): WebXml.com.cn reads (5) "high/low", (6) date and weather, (7) wind;
    ' the tempuri.org service reads (2) weather, (3) "low~high", (4) wind.
    Private Function PWeatherCall(ByVal sRequest As String) As String
        Dim oDoc As New XmlDocument
        oDoc.LoadXml(sRequest)
        Dim oCall = oDoc.SelectSingleNode("//*[local-name()='Body']/*[1]")
        Dim sCity = oCall.SelectSingleNode("*[local-name()='theCityName']").InnerText
        Dim arrItems() As String
        If oCall.NamespaceURI = "http://WebXml.com.cn/" Then
            arrItems = {"", sCity, "", "0.gif", Now.ToString("yyyy-MM-dd HH:mm:ss"), "20℃/10℃", Now.ToString("M月d日") & " 晴", "微风"}
        Else
            arrItems = {sCity, Now.ToString("yyyy-MM-dd"), "晴", "10℃~20", "微风"}
        End If
        Return "<getWeatherbyCityNameResponse xmlns=""" & oCall.NamespaceURI & """><getWeatherbyCityNameResult>" &
               String.Concat(arrItems.Select(Function(sItem) "<string>" & SecurityElement.Escape(sItem) & "</string>")) &
               "</getWeatherbyCityNameResult></getWeatherbyCityNameResponse>"
    End Function

    ' One RPC call of urn:SmsServer_wsdl: the body's first element names the operation, its children the arguments.
    Private Function PSmsCall(ByVal sRequest As String) As String
        Dim oDoc As New XmlDocument
        oDoc.LoadXml(sRequest)
        Dim oCall = oDoc.SelectSingleNode("//*[local-name()='Body']/*[1]")
        Dim Arg = Function(sName As String) As String
                      Dim oNode = oCall.SelectSingleNode("*[local-name()='" & sName & "']")
                      Return If(oNode Is Nothing, "", oNode.InnerText)
                  End Function
        Dim sReturn As String
        Select Case oCall.LocalName
            Case "UserLoginIn"
                If Arg("Username") = "" OrElse Arg("Password") = "" Then
                    sReturn = "<return xsi:type=""xsd:int"">-1</return>"
                Else
                    SyncLock oUsers
                        oUsers(oUsers.Count + 1) = Arg("Username")
                        sReturn = "<return xsi:type=""xsd:int"">" & oUsers.Count & "</return>"
                    End SyncLock
                End If
            Case "UserLoginOut"
                sReturn = "<return xsi:type=""xsd:int"">0</return>"
            Case "UserSendMessage"
                If Not oUsers.ContainsKey(CInt(Val(Arg("UserId")))) Then Throw New ApplicationException("not logged in")
                File.AppendAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SmsSent.txt"), Arg("Destnumbers") & vbTab & Arg("Msg") & vbLf, Encoding.UTF8)
                sReturn = "<return xsi:type=""tns:S_SendMessageResponse"" />"
            Case Else
                Throw New NotSupportedException(oCall.LocalName)
        End Select
        Return "<tns:" & oCall.LocalName & "Response xmlns:tns=""urn:SmsServer_wsdl"">" & sReturn & "</tns:" & oCall.LocalName & "Response>"
    End Function

End Module
