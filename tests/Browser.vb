Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Runtime.Serialization.Json
Imports System.Xml
Imports System.Xml.Linq

''' <summary>
''' A user's browser on the page that ./run.sh serves on 127.0.0.1:8080. It keeps the session cookie
''' of its sign-in and follows no redirect.
''' </summary>
Public Class Browser
    Public Const Site As String = "http://127.0.0.1:8080"
    Public Const PagePath As String = "/Common/PatientMessages.aspx"
    Private ReadOnly cookies As New CookieContainer

    ''' <summary>Signs in through the sign-in stand-in as user at hospital ho; without user, stays out.</summary>
    Public Sub New(Optional ByVal user As String = Nothing, Optional ByVal ho As String = Nothing)
        If user IsNot Nothing Then Request("/Login.aspx?UserCode=" & user & "&HoCode=" & ho).Close()
    End Sub

    ''' <summary>A GET of path, or a POST of body when there is one.</summary>
    Public Function Request(ByVal path As String, Optional ByVal body As String = Nothing,
                            Optional ByVal contentType As String = Nothing) As HttpWebResponse
        Dim req = CType(WebRequest.Create(Site & path), HttpWebRequest)
        req.CookieContainer = cookies
        req.AllowAutoRedirect = False
        If body IsNot Nothing Then
            req.Method = "POST"
            req.ContentType = contentType
            If contentType.StartsWith("application/x-www-form-urlencoded") Then req.Headers.Add("X-MicrosoftAjax", "Delta=true")
            Dim bytes = Encoding.UTF8.GetBytes(body)
            Using stream = req.GetRequestStream()
                stream.Write(bytes, 0, bytes.Length)
            End Using
        End If
        Try
            Return CType(req.GetResponse(), HttpWebResponse)
        Catch ex As WebException When ex.Response IsNot Nothing
            Return CType(ex.Response, HttpWebResponse)
        End Try
    End Function

    Private Function Read(ByVal path As String, Optional ByVal body As String = Nothing,
                          Optional ByVal contentType As String = Nothing) As String
        Using response = Request(path, body, contentType), reader As New StreamReader(response.GetResponseStream())
            Return reader.ReadToEnd()
        End Using
    End Function

    ''' <summary>The page of patient ptNo.</summary>
    Public Function Open(ByVal ptNo As String) As String
        Return Read(PagePath & "?Pt_No=" & ptNo)
    End Function

    ''' <summary>The value of the hidden field name in html.</summary>
    Public Shared Function Hidden(ByVal html As String, ByVal name As String) As String
        For Each input As Match In Regex.Matches(html, "<input(?:[^>""]|""[^""]*"")*type=""hidden""(?:[^>""]|""[^""]*"")*>")
            If input.Value.Contains("name=""" & name & """") Then
                Return WebUtility.HtmlDecode(Regex.Match(input.Value, "value=""([^""]*)""").Groups(1).Value)
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>Calls the page method name with the JSON args and returns the "d" of its answer.</summary>
    Public Function Method(ByVal ptNo As String, ByVal name As String, ByVal args As String) As XElement
        Dim answer = Encoding.UTF8.GetBytes(Read(PagePath & "/" & name & "?Pt_No=" & ptNo, args, "application/json; charset=utf-8"))
        Using reader = JsonReaderWriterFactory.CreateJsonReader(answer, XmlDictionaryReaderQuotas.Max)
            Return XElement.Load(reader).Element("d")
        End Using
    End Function

    ''' <summary>The list of patient ptNo's messages at hospital ho, as FillPatientMessage gives it.</summary>
    Public Function List(ByVal ptNo As String, ByVal ho As String) As String
        Return Method(ptNo, "FillPatientMessage", "{""paramData"":{""Pt_No"":""" & ptNo & """,""MsgCount"":""20"",""MhCode"":""" & ho & """}}").Element("MainData").Value
    End Function

    ''' <summary>
    ''' Types text into the page of patient ptNo and clicks Save, as the partial postback of updMsg
    ''' with the page's hidden fields; fields are more "name=value" pairs, such as "chkblock=on".
    ''' Returns the answer.
    ''' </summary>
    Public Function Save(ByVal ptNo As String, ByVal text As String, ParamArray fields() As String) As String
        Dim html = Open(ptNo)
        Dim form As New List(Of String)(fields)
        form.AddRange({"ScriptManager1=updMsg%7CbtnSave", "__EVENTTARGET=btnSave", "__ASYNCPOST=true", "txtMsg=" & WebUtility.UrlEncode(text)})
        If Not fields.Any(Function(f) f.StartsWith("cmbPriority=")) Then form.Add("cmbPriority=L")
        For Each name In {"__VIEWSTATE", "__VIEWSTATEGENERATOR", "__EVENTVALIDATION", "hidMsgCount", "hdnMerged", "hdnBlk", "hdnBlkMsg"}
            Dim value = Hidden(html, name)
            If value IsNot Nothing Then form.Add(name & "=" & WebUtility.UrlEncode(value))
        Next
        Return Read(PagePath & "?Pt_No=" & ptNo, String.Join("&", form), "application/x-www-form-urlencoded")
    End Function
End Class
