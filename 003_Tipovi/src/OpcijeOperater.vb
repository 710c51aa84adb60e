''' <summary>
''' The operator's options. They are saved with the others by OpcijeLokalno.SpremiSettingsSVE and
''' given back by UcitajOpcijeFileSVE, in OpcijeTvrtka's manner: one attribute per writable option
''' property with no attributes of its own.
''' </summary>
Public Class OpcijeOperater

    Public Sub New()
        ' Each new instance registers itself in bOpcijeOperater, as OpcijeTvrtka does.
        bOpcijeOperater = Me
    End Sub

    Public Function provjeriDatotekaImaOpcije(ByVal xmlDok As Xml.XmlDocument) As Boolean
        For Each x As Xml.XmlAttribute In PocetniElement(xmlDok).Attributes
            If Opcija(x.Name) IsNot Nothing Then Return True
        Next
    End Function

    Public Function UcitajXmlOpcije(ByVal xmlDok As Xml.XmlDocument) As Boolean
        For Each x As Xml.XmlAttribute In PocetniElement(xmlDok).Attributes
            Try
                Dim propert As Reflection.PropertyInfo = Opcija(x.Name)
                If propert IsNot Nothing Then propert.SetValue(Me, Convert.ChangeType(x.Value, propert.PropertyType), Nothing)
                UcitajXmlOpcije = True
            Catch ex As Exception
            End Try
        Next
    End Function

    Private Function PocetniElement(ByVal xmlDok As Xml.XmlDocument) As Xml.XmlNode
        If xmlDok.ChildNodes.Item(0).InnerText = "version=""1.0"" standalone=""yes""" Then
            Return xmlDok.ChildNodes.Item(1).ChildNodes.Item(0)
        Else
            Return xmlDok.ChildNodes.Item(0).ChildNodes.Item(0)
        End If
    End Function

    Private Function Opcija(ByVal ime As String) As Reflection.PropertyInfo
        Dim propert As Reflection.PropertyInfo = Me.GetType.GetProperty(ime)
        If propert IsNot Nothing AndAlso propert.GetCustomAttributes(False).Length = 0 AndAlso propert.CanWrite Then Return propert
        Return Nothing
    End Function

End Class
