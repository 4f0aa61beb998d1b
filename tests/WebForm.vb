Imports System.Collections.Specialized
Imports System.Net
Imports System.Text.RegularExpressions

''' <summary>
''' A page of the running application as a browser holds it: loads it, keeps its hidden fields, the values of
''' its text boxes, selected list items and checked boxes, and posts a button's click back with them.
''' </summary>
Public Class WebForm

    Private ReadOnly strUrl As String
    Private strHtml As String

    Public Sub New(ByVal strUrl As String)
        Me.strUrl = strUrl
        Using objClient As New WebClient
            strHtml = objClient.DownloadString(strUrl)
        End Using
    End Sub

    Public ReadOnly Property Html() As String
        Get
            Return strHtml
        End Get
    End Property

    Private Shared Function Attribute(ByVal strTag As String, ByVal strName As String) As String
        Dim objMatch As Match = Regex.Match(strTag, "\s" & strName & "=""([^""]*)""")
        Return If(objMatch.Success, WebUtility.HtmlDecode(objMatch.Groups(1).Value), Nothing)
    End Function

    ' The fields a browser sends: named inputs but buttons and unchecked boxes, text areas, each list's selected (or first) item.
    Public Function Fields() As NameValueCollection
        Dim colFields As New NameValueCollection
        For Each objInput As Match In Regex.Matches(strHtml, "<input((?:[^>""]|""[^""]*"")*)>")
            Dim strTag As String = objInput.Groups(1).Value
            Dim strType As String = Attribute(strTag, "type")
            If Attribute(strTag, "name") Is Nothing OrElse strType = "submit" Then Continue For
            If (strType = "checkbox" OrElse strType = "radio") AndAlso Attribute(strTag, "checked") Is Nothing Then Continue For
            colFields(Attribute(strTag, "name")) = If(Attribute(strTag, "value"), "on")
        Next
        For Each objArea As Match In Regex.Matches(strHtml, "<textarea[^>]*\sname=""([^""]*)""[^>]*>\r?\n?(.*?)</textarea>", RegexOptions.Singleline)
            colFields(objArea.Groups(1).Value) = WebUtility.HtmlDecode(objArea.Groups(2).Value)
        Next
        For Each objList As Match In Regex.Matches(strHtml, "<select[^>]*\sname=""([^""]*)""[^>]*>(.*?)</select>", RegexOptions.Singleline)
            Dim colOptions As MatchCollection = Regex.Matches(objList.Groups(2).Value, "<option((?:[^>""]|""[^""]*"")*)>")
            Dim objChosen As Match = colOptions.Cast(Of Match).FirstOrDefault(Function(objOption) Attribute(objOption.Groups(1).Value, "selected") IsNot Nothing)
            If objChosen Is Nothing AndAlso colOptions.Count > 0 Then objChosen = colOptions(0)
            If objChosen IsNot Nothing Then colFields(objList.Groups(1).Value) = Attribute(objChosen.Groups(1).Value, "value")
        Next
        Return colFields
    End Function

    ' Clicks a button as a browser does, after typing the given field and value pairs, and keeps the page that answers;
    ' False, with nothing sent, when the page shows it disabled.
    Public Function Click(ByVal strButton As String, ByVal ParamArray astrTyped() As String) As Boolean
        Dim strTag As String = Regex.Match(strHtml, "<input[^>]*\sname=""" & strButton & """[^>]*>").Value
        If Attribute(strTag, "disabled") IsNot Nothing Then Return False
        Dim colFields As NameValueCollection = Fields()
        colFields(strButton) = Attribute(strTag, "value")
        For i As Integer = 0 To astrTyped.Length - 2 Step 2
            colFields(astrTyped(i)) = astrTyped(i + 1)
        Next
        Using objClient As New WebClient
            strHtml = Text.Encoding.UTF8.GetString(objClient.UploadValues(strUrl, colFields))
        End Using
        Return True
    End Function

End Class
