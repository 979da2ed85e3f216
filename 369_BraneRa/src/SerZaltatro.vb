' Client proxy of the web service SerZaltatro (302_ASClass/src/SerZaltatro.asmx.vb), as a web
' reference generates it, with the web methods that BraneRa and 372 (upDataFile, readFormXML) call. The service address is read
' from the registry value "linkUrl" (GetRegUrl), as BraneRa keeps its other settings.
Namespace SerZaltatro

    <System.Web.Services.WebServiceBindingAttribute(Name:="SerZaltatroSoap", [Namespace]:="http://www.archive-service.example/")> _
    Partial Public Class SerZaltatro
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        Public Sub New()
            MyBase.New()
            Dim u As String = AToMod.GetRegUrl()
            If u <> "" Then Me.Url = u
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.archive-service.example/RequestCls", RequestNamespace:="http://www.archive-service.example/", ResponseNamespace:="http://www.archive-service.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function RequestCls(ByVal SV As String, ByVal DB As String, ByVal SPName As String, ByVal sValue() As String, ByVal sta As Short) As System.Data.DataSet
            Dim results() As Object = Me.Invoke("RequestCls", New Object() {SV, DB, SPName, sValue, sta})
            Return CType(results(0), System.Data.DataSet)
        End Function

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.archive-service.example/upDataFile", RequestNamespace:="http://www.archive-service.example/", ResponseNamespace:="http://www.archive-service.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function upDataFile(ByVal SV As String, ByVal DB As String, ByVal Uid As Integer, ByVal Psw As String, ByVal ID As Integer, ByVal Sequence As Short, ByVal TableName As String, ByVal Batch As Short, ByVal Temp As String, ByVal Suffix As String, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal buf() As Byte) As Short
            Dim results() As Object = Me.Invoke("upDataFile", New Object() {SV, DB, Uid, Psw, ID, Sequence, TableName, Batch, Temp, Suffix, buf})
            Return CType(results(0), Short)
        End Function
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.archive-service.example/readFormXML", RequestNamespace:="http://www.archive-service.example/", ResponseNamespace:="http://www.archive-service.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function readFormXML(ByVal SV As String, ByVal DB As String, ByVal UID As Integer, ByVal PSW As String, ByVal TableName As String, ByVal CIDS As String) As System.Data.DataSet
            Dim results() As Object = Me.Invoke("readFormXML", New Object() {SV, DB, UID, PSW, TableName, CIDS})
            Return CType(results(0), System.Data.DataSet)
        End Function
    End Class
End Namespace
