Imports System.IO
Imports System.Xml.Serialization

''' <summary>
''' The plug-in's "General" settings: how to reach the BCRS service and who this till is.
''' </summary>
Public Class clsPluginSettingsVouchers

    Public Property APIClientName As String
    Public Property APIClientPassword As String
    ''' <summary>The service's base address; each method's name is appended to it.</summary>
    Public Property APIEndpoint As String
    Public Property APIStore As String
    Public Property APIChain As String
    Public Property APIBCRSRegistrationNumber As String

    Public Shared Function DeserializeFromXML(xml As String) As clsPluginSettingsVouchers
        Using sr As New StringReader(xml)
            Return CType(New XmlSerializer(GetType(clsPluginSettingsVouchers)).Deserialize(sr), clsPluginSettingsVouchers)
        End Using
    End Function

End Class
