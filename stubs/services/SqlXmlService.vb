' SQLXML web service stand-in (not SQL Server's SQLXML service that 012's Alpha proxy was made for):
' GetTop10/25/50/100 answer with the most expensive products of up to six SKU categories (AMPL,
' CAMC, ... TVRC) from IXVERA_Prod, read through the SQL Server stand-in, as one SqlRowSet;
' returnValue is the count of rows. Served at /stubs/SqlXmlAlpha.asmx.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml
Imports System.Xml.Serialization

<WebService(Namespace:="http://sqlxml-host.example/SQLXML/Alpha")> _
Public Class SqlXmlAlphaService
    Inherits WebService

    Private Shared Function Top(ByVal intRows As Integer, ByVal astrCategories() As String, ByRef returnValue As Integer) As Object()
        Dim dtbTop As New DataTable("Products")
        Using cnn As New SqlConnection("Data Source=(local);Initial Catalog=IXVERA_Prod;UID=sa;PWD=")
            Dim cmd As New SqlCommand("SELECT ItemID, SKU, BrandID, Model, Description, NetPrice FROM Products " & _
                "WHERE SUBSTRING(SKU, 1, 4) IN (@Cat1, @Cat2, @Cat3, @Cat4, @Cat5, @Cat6) ORDER BY NetPrice DESC, ItemID", cnn)
            For i As Integer = 0 To 5
                cmd.Parameters.AddWithValue("@Cat" & (i + 1), If(CObj(astrCategories(i)), DBNull.Value))
            Next
            cnn.Open()
            Using rdr As SqlDataReader = cmd.ExecuteReader()
                dtbTop.Load(rdr)
            End Using
        End Using
        While dtbTop.Rows.Count > intRows
            dtbTop.Rows.RemoveAt(intRows)
        End While
        Dim dstTop As New DataSet("SqlRowSet1")
        dstTop.Tables.Add(dtbTop)
        returnValue = dtbTop.Rows.Count
        Return New Object() {dstTop}
    End Function

    <WebMethod(), SoapDocumentMethod(ParameterStyle:=SoapParameterStyle.Wrapped)> _
    Public Function GetTop10(<XmlElement(IsNullable:=True)> ByVal Cat1 As String, <XmlElement(IsNullable:=True)> ByVal Cat2 As String, <XmlElement(IsNullable:=True)> ByVal Cat3 As String, <XmlElement(IsNullable:=True)> ByVal Cat4 As String, <XmlElement(IsNullable:=True)> ByVal Cat5 As String, <XmlElement(IsNullable:=True)> ByVal Cat6 As String, ByRef returnValue As Integer) As <XmlArrayItem("SqlXml", GetType(XmlNode), [Namespace]:="http://schemas.microsoft.com/SQLServer/2001/12/SOAP/types/SqlResultStream", IsNullable:=False), XmlArrayItem("SqlRowSet", GetType(DataSet), [Namespace]:="http://schemas.microsoft.com/SQLServer/2001/12/SOAP/types/SqlResultStream", IsNullable:=False), XmlArrayItem("SqlResultCode", GetType(Integer), [Namespace]:="http://schemas.microsoft.com/SQLServer/2001/12/SOAP/types/SqlResultStream", IsNullable:=False)> Object()
        Return Top(10, New String() {Cat1, Cat2, Cat3, Cat4, Cat5, Cat6}, returnValue)
    End Function

    <WebMethod(), SoapDocumentMethod(ParameterStyle:=SoapParameterStyle.Wrapped)> _
    Public Function GetTop25(<XmlElement(IsNullable:=True)> ByVal Cat1 As String, <XmlElement(IsNullable:=True)> ByVal Cat2 As String, <XmlElement(IsNullable:=True)> ByVal Cat3 As String, <XmlElement(IsNullable:=True)> ByVal Cat4 As String, <XmlElement(IsNullable:=True)> ByVal Cat5 As String, <XmlElement(IsNullable:=True)> ByVal Cat6 As String, ByRef returnValue As Integer) As <XmlArrayItem("SqlXml", GetType(XmlNode), [Namespace]:="http://schemas.microsoft.com/SQLServer/2001/12/SOAP/types/SqlResultStream", IsNullable:=False), XmlArrayItem("SqlRowSet", GetType(DataSet), [Namespace]:="http://schemas.microsoft.com/SQLServer/2001/12/SOAP/types/SqlResultStream", IsNullable:=False), XmlArrayItem("SqlResultCode", GetType(Integer), [Namespace]:="http://schemas.microsoft.com/SQLServer/2001/12/SOAP/types/SqlResultStream", IsNullable:=False)> Object()
        Return Top(25, New String() {Cat1, Cat2, Cat3, Cat4, Cat5, Cat6}, returnValue)
    End Function

    <WebMethod(), SoapDocumentMethod(ParameterStyle:=SoapParameterStyle.Wrapped)> _
    Public Function GetTop50(<XmlElement(IsNullable:=True)> ByVal Cat1 As String, <XmlElement(IsNullable:=True)> ByVal Cat2 As String, <XmlElement(IsNullable:=True)> ByVal Cat3 As String, <XmlElement(IsNullable:=True)> ByVal Cat4 As String, <XmlElement(IsNullable:=True)> ByVal Cat5 As String, <XmlElement(IsNullable:=True)> ByVal Cat6 As String, ByRef returnValue As Integer) As <XmlArrayItem("SqlXml", GetType(XmlNode), [Namespace]:="http://schemas.microsoft.com/SQLServer/2001/12/SOAP/types/SqlResultStream", IsNullable:=False), XmlArrayItem("SqlRowSet", GetType(DataSet), [Namespace]:="http://schemas.microsoft.com/SQLServer/2001/12/SOAP/types/SqlResultStream", IsNullable:=False), XmlArrayItem("SqlResultCode", GetType(Integer), [Namespace]:="http://schemas.microsoft.com/SQLServer/2001/12/SOAP/types/SqlResultStream", IsNullable:=False)> Object()
        Return Top(50, New String() {Cat1, Cat2, Cat3, Cat4, Cat5, Cat6}, returnValue)
    End Function

    <WebMethod(), SoapDocumentMethod(ParameterStyle:=SoapParameterStyle.Wrapped)> _
    Public Function GetTop100(<XmlElement(IsNullable:=True)> ByVal Cat1 As String, <XmlElement(IsNullable:=True)> ByVal Cat2 As String, <XmlElement(IsNullable:=True)> ByVal Cat3 As String, <XmlElement(IsNullable:=True)> ByVal Cat4 As String, <XmlElement(IsNullable:=True)> ByVal Cat5 As String, <XmlElement(IsNullable:=True)> ByVal Cat6 As String, ByRef returnValue As Integer) As <XmlArrayItem("SqlXml", GetType(XmlNode), [Namespace]:="http://schemas.microsoft.com/SQLServer/2001/12/SOAP/types/SqlResultStream", IsNullable:=False), XmlArrayItem("SqlRowSet", GetType(DataSet), [Namespace]:="http://schemas.microsoft.com/SQLServer/2001/12/SOAP/types/SqlResultStream", IsNullable:=False), XmlArrayItem("SqlResultCode", GetType(Integer), [Namespace]:="http://schemas.microsoft.com/SQLServer/2001/12/SOAP/types/SqlResultStream", IsNullable:=False)> Object()
        Return Top(100, New String() {Cat1, Cat2, Cat3, Cat4, Cat5, Cat6}, returnValue)
    End Function

End Class
