' Regulations services stand-ins (not the outside CFRSearchWS, CFRSectWS and CFRTocWS that 016 cfr calls
' through the SOAP Toolkit): the three calls of its pages, answered from the CFRSQL database at the
' connection string that the page sends (the SQL Server stand-in, db/CFRSQL.sql), as XHTML or as XML.
' Served at /stubs/CFR*WS.asmx; their WSDLs (?wsdl) are 016's strCFRURL & "CFR*WS.wsdl".
Imports System.Data
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Linq

Friend Module CFRData
    Public Const CFRNamespace As String = "http://www.regsite.example/cfr/"

    ' The rows that strSQL selects from CFRSQL, with @P0, @P1, ... set to the values given.
    Public Function Items(ByVal strConnect As String, ByVal strSQL As String, ByVal ParamArray aValues() As Object) As DataTable
        Dim tblItems As New DataTable
        Using cnn As New SqlConnection(Regex.Replace(strConnect, "Provider=[^;]*;?", "", RegexOptions.IgnoreCase))
            Dim dapItems As New SqlDataAdapter(strSQL, cnn)
            For i As Integer = 0 To aValues.Length - 1
                dapItems.SelectCommand.Parameters.AddWithValue("@P" & i, aValues(i))
            Next
            dapItems.Fill(tblItems)
        End Using
        Return tblItems
    End Function

    ' An XHTML page: the path from ti0 down to strParent (the shown item's parent, DBNull for none) as links,
    ' then the body's elements.
    Public Function XhtmlPage(ByVal strConnect As String, ByVal strParent As Object, ByVal strTitle As String, ByVal xBody As Object) As String
        Dim xPath As New XElement("p")
        While Not IsDBNull(strParent)
            Dim rowParent As DataRow = Items(strConnect, "SELECT ItemID, ParentID, Heading FROM CFRItems WHERE ItemID = @P0", strParent).Rows(0)
            xPath.AddFirst(<a href=<%= "opentoc.aspx?TocID=" & rowParent("ItemID") %>><%= rowParent("Heading") %></a>, " > ")
            strParent = rowParent("ParentID")
        End While
        Dim xPage As XElement = <html><head><meta http-equiv="Content-Type" content="text/html; charset=utf-8"/>
                                    <title><%= strTitle %></title></head><body><%= xPath %><%= xBody %></body></html>
        For Each xElement As XElement In xPage.DescendantsAndSelf()
            xElement.Name = XNamespace.Get("http://www.w3.org/1999/xhtml") + xElement.Name.LocalName
        Next
        Return "<!DOCTYPE html PUBLIC ""-//W3C//DTD XHTML 1.0 Strict//EN"" ""http://www.w3.org/TR/xhtml1/DTD/xhtml1-strict.dtd"">" & vbCrLf & xPage.ToString()
    End Function

    Public Function ItemLinks(ByVal tblItems As DataTable) As XElement
        Return <ul><%= From row As DataRow In tblItems.Rows Select _
                   <li><a href=<%= "opentoc.aspx?TocID=" & row("ItemID") %>><%= row("Heading") %></a></li> %></ul>
    End Function

    Public Function ItemList(ByVal tblItems As DataTable) As IEnumerable(Of XElement)
        Return From row As DataRow In tblItems.Rows Select <item id=<%= row("ItemID") %> level=<%= row("ItemLevel") %>><%= row("Heading") %></item>
    End Function
End Module

<WebService(Name:="CFRTocWS", Namespace:=CFRNamespace), WebServiceBinding(Name:="CFRTocSoapPort")> _
Public Class CFRTocWS
    Inherits WebService

    ' The table of contents strTocID (ti0 for all titles): its heading and the entries under it.
    <WebMethod(), SoapDocumentMethod(Binding:="CFRTocSoapPort")> _
    Public Function GetTocById(ByVal strConnect As String, ByVal strTitleID As String, ByVal strFormat As String, ByVal strTocID As String) As String
        Dim tblToc As DataTable = Items(strConnect, "SELECT ItemID, ParentID, ItemLevel, Heading FROM CFRItems WHERE ItemID = @P0 AND ItemLevel < 7", strTocID)
        If tblToc.Rows.Count = 0 Then Return "ERROR: Table of contents missing for " & strTocID
        Dim tblEntries As DataTable = Items(strConnect, "SELECT ItemID, ItemLevel, Heading FROM CFRItems WHERE ParentID = @P0 ORDER BY Seq", strTocID)
        Dim strHeading As String = tblToc.Rows(0)("Heading")
        If strFormat = "XML" Then
            Return (<toc id=<%= strTocID %> level=<%= tblToc.Rows(0)("ItemLevel") %>><heading><%= strHeading %></heading><%= ItemList(tblEntries) %></toc>).ToString()
        End If
        Return XhtmlPage(strConnect, tblToc.Rows(0)("ParentID"), strHeading, {<h1><%= strHeading %></h1>, ItemLinks(tblEntries)})
    End Function
End Class

<WebService(Name:="CFRSectWS", Namespace:=CFRNamespace), WebServiceBinding(Name:="CFRSectSoapPort")> _
Public Class CFRSectWS
    Inherits WebService

    ' The section strSectID: its heading and text.
    <WebMethod(), SoapDocumentMethod(Binding:="CFRSectSoapPort")> _
    Public Function GetSectById(ByVal strConnect As String, ByVal strFormat As String, ByVal strSectID As String) As String
        Dim tblSect As DataTable = Items(strConnect, "SELECT ParentID, Heading, Body FROM CFRItems WHERE ItemID = @P0 AND ItemLevel = 7", strSectID)
        If tblSect.Rows.Count = 0 Then Return "ERROR: Section missing: " & strSectID
        Dim strHeading As String = tblSect.Rows(0)("Heading")
        If strFormat = "XML" Then
            Return (<section id=<%= strSectID %>><heading><%= strHeading %></heading><text><%= tblSect.Rows(0)("Body") %></text></section>).ToString()
        End If
        Return XhtmlPage(strConnect, tblSect.Rows(0)("ParentID"), strHeading, {<h1><%= strHeading %></h1>, <p><%= tblSect.Rows(0)("Body") %></p>})
    End Function
End Class

<WebService(Name:="CFRSearchWS", Namespace:=CFRNamespace), WebServiceBinding(Name:="CFRSearchSoapPort")> _
Public Class CFRSearchWS
    Inherits WebService

    ' The first lngMaxHits entries from level intMinLevel to intMaxLevel (7: sections) of title strTitleID
    ' ("" for all) whose heading or text holds strSearch; lngTOCItems and lngSectItems count what is searched.
    <WebMethod(), SoapDocumentMethod(Binding:="CFRSearchSoapPort")> _
    Public Function GetSearchResults(ByVal strConnect As String, ByVal strSearch As String, ByVal lngMaxHits As Integer, ByVal intMinLevel As Short, ByVal intMaxLevel As Short, _
            ByVal strTitleID As String, ByVal lngTOCItems As Integer, ByVal lngSectItems As Integer, ByVal strResultFormat As String) As String
        Dim tblHits As DataTable = Items(strConnect, "SELECT ItemID, ItemLevel, Heading FROM CFRItems WHERE ItemLevel BETWEEN @P0 AND @P1 " & _
            "AND (ItemID = @P2 OR ItemID LIKE @P3) AND (Heading LIKE @P4 OR Body LIKE @P4) ORDER BY ItemLevel, ItemID", _
            intMinLevel, intMaxLevel, "ti" & strTitleID, If(strTitleID = "", "ti%", "ti" & strTitleID & "st%"), "%" & strSearch & "%")
        While tblHits.Rows.Count > lngMaxHits
            tblHits.Rows.RemoveAt(lngMaxHits)
        End While
        If strResultFormat = "XML" Then
            Return (<results term=<%= strSearch %> hits=<%= tblHits.Rows.Count %>><%= ItemList(tblHits) %></results>).ToString()
        End If
        Dim lngSearched As Integer = If(intMinLevel < 7, lngTOCItems, 0) + If(intMaxLevel = 7, lngSectItems, 0)
        Return XhtmlPage(strConnect, DBNull.Value, "Search results", {<h1>Search results</h1>, _
            <p><%= tblHits.Rows.Count %> entries of <%= lngSearched %> searched hold "<%= strSearch %>"</p>, ItemLinks(tblHits)})
    End Function
End Class
