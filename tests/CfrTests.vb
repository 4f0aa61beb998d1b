''' <summary>
''' 016 cfr's pages, requested from the running application (./start.sh): they call the CFR services
''' through the SOAP client stand-in, over the CFRSQL seed.
''' </summary>
Module CfrTests

    ''' <summary>
    ''' WebClient.DownloadString throws a WebException on an error status, so a page that fails on
    ''' the server fails the test instead of handing back its error text.
    ''' </summary>
    Private Function CfrPage(ByVal strPage As String) As String
        Using objClient As New System.Net.WebClient
            Return objClient.DownloadString("http://127.0.0.1/cfr/" & strPage)
        End Using
    End Function

    ''' <summary>
    ''' The test walks down from the root contents to title 21, then to part 101, then to section
    ''' 101.9. The last page must contain the section's Body from CFRItems word for word.
    ''' </summary>
    Public Sub TestTableOfContentsOpensFromTi0DownToASection()
        IsTrue(CfrPage("opentoc.aspx").Contains("href=""opentoc.aspx?TocID=ti21"">Title 21 - Food and Drugs<"), "ti0 lists title 21")
        IsTrue(CfrPage("opentoc.aspx?TocID=ti21st-ch1scBpn101").Contains("href=""opentoc.aspx?TocID=ti21st-ch1scBpn101sn9"""), "part 101 lists 101.9")
        IsTrue(CfrPage("opentoc.aspx?TocID=ti21st-ch1scBpn101sn9").Contains(CStr(Scalar("CFRSQL", "SELECT Body FROM CFRItems WHERE ItemID = 'ti21st-ch1scBpn101sn9'"))), "101.9's text")
    End Sub

    Public Sub TestUnknownTocIdFallsBackToSubtitleAThenB()
        IsTrue(CfrPage("opentoc.aspx?TocID=ti7st_").Contains("<h1>Subtitle A - Office of the Secretary of Agriculture</h1>"), "ti7st_ opens ti7stA")
        ' Title 21 has no subtitle A, so the fallback tries B. When that is also missing, the
        ' whole page is this error line.
        AreEqual("ERROR: Table of contents missing for ti21stB", CfrPage("opentoc.aspx?TocID=ti21st_"))
    End Sub

    ''' <summary>
    ''' The same term is counted across all titles with both the contents and the sections searched,
    ''' then limited to sections with two hits, then limited to title 7, where nothing matches.
    ''' </summary>
    Public Sub TestSearchKeepsToTheLevelsTitleAndHitsAsked()
        Dim strAll As String = CfrPage("results.aspx?Term=label&MaxHits=25&Level=Parts&InTOC=on&InSect=on&Title=All+Titles")
        IsTrue(strAll.Contains("4 entries") AndAlso strAll.Contains("TocID=ti21st-ch1scBpn101"""), "part 101 and its three sections")
        Dim strSections As String = CfrPage("results.aspx?Term=label&MaxHits=2&Level=Parts&InSect=on&Title=21+Food+and+Drugs")
        IsTrue(strSections.Contains("2 entries") AndAlso Not strSections.Contains("TocID=ti21st-ch1scBpn101"""), "two sections only")
        IsTrue(CfrPage("results.aspx?Term=label&MaxHits=25&Level=Parts&InTOC=on&InSect=on&Title=7+Agriculture").Contains("0 entries"), "none in title 7")
    End Sub

    ''' <summary>
    ''' With no query string, xmlsect.aspx answers with section 101.9 and xmltoc.aspx with a list of
    ''' three items.
    ''' </summary>
    Public Sub TestXmlPagesAnswerTheSectionAndTheTocAsXml()
        Dim xSect As XElement = XElement.Parse(CfrPage("xmlsect.aspx"))
        AreEqual("ti21st-ch1scBpn101sn9", xSect.@id)
        AreEqual("101.9 Nutrition labeling of food.", xSect.<heading>.Value)
        AreEqual(3, XElement.Parse(CfrPage("xmltoc.aspx")).<item>.Count())
    End Sub

End Module
