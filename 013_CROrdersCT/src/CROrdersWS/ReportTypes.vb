' Defines the XML-serializable message types exchanged with the report web service to request
' report pages, exports, text and group searches, drill-downs and totaller views. Each value-typed
' XML attribute is paired with an XmlIgnore Boolean ending in Specified. XmlSerializer writes that
' attribute only when the flag is True, and sets the flag when it reads the attribute back. Fields
' typed Object that carry several XmlElementAttribute entries form element choices, and the
' element name is picked from the runtime type of the value. Request contexts form an inheritance
' tree rooted at RequestContext, and XmlInclude lists let a field declared as a base type carry
' any listed subclass.
Imports System.Web.Services
Imports System.Web.Services.Protocols

Namespace CROrdersWS
''' <summary>
''' Every class here uses the identical XmlType namespace string. On reading, XmlSerializer treats
''' elements in any other namespace as unknown and skips them, so all classes must keep the same
''' value.
''' </summary>
<System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://crystaldecisions.com/reportwebservice/9.1/")> _
Public Class ExcelFormatOptions
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public ExcelTabHasColumnHeadings As Boolean


    ''' <summary>
    ''' Setting the value alone changes nothing in the output. For example, value False with this
    ''' flag True writes ExcelTabHasColumnHeadings="false", while value True with this flag False
    ''' writes no attribute at all.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public ExcelTabHasColumnHeadingsSpecified As Boolean

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public ExcelUseConstantColumnWidth As Boolean


    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public ExcelUseConstantColumnWidthSpecified As Boolean

    ''' <summary>
    ''' The serializer does not link this width to ExcelUseConstantColumnWidth, so it is sent only
    ''' when its own Specified flag is set.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public ExcelConstantColumnWidth As Double


    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public ExcelConstantColumnWidthSpecified As Boolean

    ''' <summary>
    ''' The integer code is passed through unchanged, and nothing here limits its range.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public UExcelAreaType As Integer


    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public UExcelAreaTypeSpecified As Boolean

    ''' <summary>
    ''' The field is a Short, so assigning a value outside -32768..32767 overflows when it is
    ''' converted, before anything is serialized.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public ExcelAreaGroupNumber As Short


    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public ExcelAreaGroupNumberSpecified As Boolean
End Class

<System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://crystaldecisions.com/reportwebservice/9.1/")> _
Public Class HTMLFormatOptions
    ''' <summary>
    ''' String attributes have no Specified flag. Nothing omits the attribute, and any other value,
    ''' including an empty string, is written.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public HTMLBaseFolderName As String

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public HTMLFileName As String

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public HTMLEnableSeparatedPages As Boolean


    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public HTMLEnableSeparatedPagesSpecified As Boolean

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public HTMLHasPageNavigator As Boolean


    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public HTMLHasPageNavigatorSpecified As Boolean

    ''' <summary>
    ''' UsePageRange being True does not cause FirstPageNumber or LastPageNumber to be written; each
    ''' needs its own Specified flag set.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public UsePageRange As Boolean


    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public UsePageRangeSpecified As Boolean

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public FirstPageNumber As Integer


    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public FirstPageNumberSpecified As Boolean

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public LastPageNumber As Integer


    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public LastPageNumberSpecified As Boolean
End Class

''' <summary>
''' These are the same three page-range fields and attribute names as in HTMLFormatOptions, but in
''' an unrelated type, so values must be copied field by field between the two.
''' </summary>
<System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://crystaldecisions.com/reportwebservice/9.1/")> _
Public Class PdfRtfWordFormatOptions
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public UsePageRange As Boolean


    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public UsePageRangeSpecified As Boolean

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public FirstPageNumber As Integer


    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public FirstPageNumberSpecified As Boolean

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public LastPageNumber As Integer


    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public LastPageNumberSpecified As Boolean
End Class

''' <summary>
''' Pairs one format options object and one destination options object with integer codes for the
''' format and the destination.
''' </summary>
<System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://crystaldecisions.com/reportwebservice/9.1/")> _
Public Class ExportOptions
    ''' <summary>
    ''' The element name follows the runtime type, so an ExcelFormatOptions value is written as an
    ''' ExcelFormatOptions element. Serializing an object of any unlisted type throws
    ''' InvalidOperationException, and nothing here checks that the value agrees with
    ''' UExportFormatType.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("PdfRtfWordFormatOptions", GetType(PdfRtfWordFormatOptions)), _
    System.Xml.Serialization.XmlElementAttribute("ExcelFormatOptions", GetType(ExcelFormatOptions)), _
    System.Xml.Serialization.XmlElementAttribute("HTMLFormatOptions", GetType(HTMLFormatOptions))> _
    Public Item As Object

    ''' <summary>
    ''' This is a second, independent choice for the destination options, again named by runtime
    ''' type. When it is Nothing, no destination element is written.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("DiskFileDestinationOptions", GetType(DiskFileDestinationOptions)), _
    System.Xml.Serialization.XmlElementAttribute("ExchangeFolderDestinationOptions", GetType(ExchangeFolderDestinationOptions)), _
    System.Xml.Serialization.XmlElementAttribute("MicrosoftMailDestinationOptions", GetType(MicrosoftMailDestinationOptions))> _
    Public Item1 As Object

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public UExportFormatType As Integer


    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public UExportFormatTypeSpecified As Boolean

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public UExportDestinationType As Integer


    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public UExportDestinationTypeSpecified As Boolean
End Class

''' <summary>
''' Each of the four integer edges is optional on its own, so a rectangle can be sent with only some
''' edges present.
''' </summary>
<System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://crystaldecisions.com/reportwebservice/9.1/")> _
Public Class TwipRect
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public left As Integer


    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public leftSpecified As Boolean

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public top As Integer


    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public topSpecified As Boolean

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public right As Integer


    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public rightSpecified As Boolean

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public bottom As Integer


    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public bottomSpecified As Boolean
End Class

<System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://crystaldecisions.com/reportwebservice/9.1/")> _
Public Class Point
    ''' <summary>
    ''' X and Y have no XmlAttribute and no Specified flag, so they are always written as child
    ''' elements, and 0 is sent when they are unset.
    ''' </summary>
    Public X As Integer
    Public Y As Integer
End Class

''' <summary>
''' Locates a subreport by group, position, rectangle, index, name and page. The three object fields
''' become child elements and are omitted when Nothing.
''' </summary>
<System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://crystaldecisions.com/reportwebservice/9.1/")> _
Public Class SubreportContext
    Public ContainingGroupInfo As CROrdersCT.CROrdersWS.TotallerNodeID
    Public Position As Point
    Public Rect As TwipRect

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public SubreportIndex As Integer


    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public SubreportIndexSpecified As Boolean

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public SubreportName As String

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public PageNumber As Integer


    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public PageNumberSpecified As Boolean

    ''' <summary>
    ''' HashCode is an ordinary integer attribute, unrelated to Object.GetHashCode, and it is sent
    ''' only when HashCodeSpecified is True.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public HashCode As Integer


    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public HashCodeSpecified As Boolean
End Class

''' <summary>
''' Holds a range parameter as a start value, an end value and integer codes for the kind of each
''' bound.
''' </summary>
<System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://crystaldecisions.com/reportwebservice/9.1/")> _
Public Class ParameterRangeValue
    Inherits ParameterValue

    ''' <summary>
    ''' The element name follows the runtime type: a Decimal 5.5 is written as StartValueCurrency
    ''' and a Date as StartValueDateTime. An Integer matches none of the listed types, so
    ''' serialization throws.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("StartValueCurrency", GetType(Decimal)), _
    System.Xml.Serialization.XmlElementAttribute("StartValueBool", GetType(Boolean)), _
    System.Xml.Serialization.XmlElementAttribute("StartValueString", GetType(String)), _
    System.Xml.Serialization.XmlElementAttribute("StartValueDateTime", GetType(Date))> _
    Public Item As Object

    ''' <summary>
    ''' The end value is a separate choice, so start and end may hold different types, and nothing
    ''' here requires them to match.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("EndValueBool", GetType(Boolean)), _
    System.Xml.Serialization.XmlElementAttribute("EndValueCurrency", GetType(Decimal)), _
    System.Xml.Serialization.XmlElementAttribute("EndValueDateTime", GetType(Date)), _
    System.Xml.Serialization.XmlElementAttribute("EndValueString", GetType(String))> _
    Public Item1 As Object

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public UUpperBoundType As Integer


    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public UUpperBoundTypeSpecified As Boolean

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public ULowerBoundType As Integer


    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public ULowerBoundTypeSpecified As Boolean
End Class

''' <summary>
''' These XmlInclude entries let the serializer accept the six listed subclasses wherever this type
''' is declared, marking each with xsi:type. An unlisted subclass would make serialization throw.
''' </summary>
<System.Xml.Serialization.XmlIncludeAttribute(GetType(ExportRequestContext)), _
System.Xml.Serialization.XmlIncludeAttribute(GetType(PageRequestContext)), _
System.Xml.Serialization.XmlIncludeAttribute(GetType(FindGroupContext)), _
System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://crystaldecisions.com/reportwebservice/9.1/"), _
System.Xml.Serialization.XmlIncludeAttribute(GetType(DrillDownRequestContext)), _
System.Xml.Serialization.XmlIncludeAttribute(GetType(FindTextRequestContext)), _
System.Xml.Serialization.XmlIncludeAttribute(GetType(TotallerRequestContext))> _
Public Class ReportPageRequestContext
    Inherits RequestContext

    ''' <summary>
    ''' IsNullable makes Nothing serialize as an element marked xsi:nil rather than being left out.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
    Public SubreportContextItem As SubreportContext

    ''' <summary>
    ''' The same nil rule applies here; this field shares the TotallerNodeID type with
    ''' SubreportContext.ContainingGroupInfo.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
    Public ViewContextItem As CROrdersCT.CROrdersWS.TotallerNodeID
End Class

<System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://crystaldecisions.com/reportwebservice/9.1/")> _
Public Class TotallerRequestContext
    Inherits ReportPageRequestContext

    ''' <summary>
    ''' With no XmlArray settings, the array is written as a wrapper element holding one int element
    ''' per entry. Nothing omits the wrapper.
    ''' </summary>
    Public MaxNodeCounts As Integer()

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public StartingChildNumber As Integer


    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public StartingChildNumberSpecified As Boolean

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public NumLevelsPastRoot As Short


    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public NumLevelsPastRootSpecified As Boolean
End Class

<System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://crystaldecisions.com/reportwebservice/9.1/")> _
Public Class FindGroupContext
    Inherits ReportPageRequestContext

    ''' <summary>
    ''' Follows the same array rule: an empty array yields an empty wrapper element, while Nothing
    ''' writes none.
    ''' </summary>
    Public GroupPath As Integer()
End Class

''' <summary>
''' PageRequestContext repeats the include for its own two subclasses, so a field declared as this
''' type can carry them too.
''' </summary>
<System.Xml.Serialization.XmlIncludeAttribute(GetType(DrillDownRequestContext)), _
System.Xml.Serialization.XmlIncludeAttribute(GetType(FindTextRequestContext)), _
System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://crystaldecisions.com/reportwebservice/9.1/")> _
Public Class PageRequestContext
    Inherits ReportPageRequestContext

    ''' <summary>
    ''' FindTextRequestContext and DrillDownRequestContext inherit this attribute, so they send the
    ''' page under the same name and Specified rule.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public PageNumber As Integer


    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public PageNumberSpecified As Boolean
End Class

<System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://crystaldecisions.com/reportwebservice/9.1/")> _
Public Class FindTextRequestContext
    Inherits PageRequestContext

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Text As String

    ''' <summary>
    ''' UDirection is an integer code with no range check here.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public UDirection As Integer


    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public UDirectionSpecified As Boolean
End Class

<System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://crystaldecisions.com/reportwebservice/9.1/")> _
Public Class DrillDownRequestContext
    Inherits PageRequestContext

    ''' <summary>
    ''' XOffset and YOffset are independent, so setting only one Specified flag sends only that
    ''' offset.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public XOffset As Integer


    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public XOffsetSpecified As Boolean

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public YOffset As Integer


    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public YOffsetSpecified As Boolean
End Class

<System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://crystaldecisions.com/reportwebservice/9.1/")> _
Public Class ExportRequestContext
    Inherits ReportPageRequestContext

    ''' <summary>
    ''' Without IsNullable, ExportInfo is simply omitted when Nothing, unlike the nullable context
    ''' fields it inherits.
    ''' </summary>
    Public ExportInfo As ExportOptions
End Class
End Namespace
