Option Strict On

'
' This namespace is internal to BEx Analyzer VariableScreen module.
'
Public Class BExVarDeSer

    ''' <summary>
    ''' The structure or type of top most node of 
    ''' the deserialisation tree.
    ''' </summary>
    <System.Xml.Serialization.XmlRoot("VARIANTS")> _
    Public Structure BExDeSer_VariantCatalog
        ' There is not link between name of element and 
        ' structurecontaining it. Therefore named it manually. 
        <System.Xml.Serialization.XmlArrayItem("RSR_S_PARA_CATALOG"), System.Xml.Serialization.XmlArray("T_CATALOG")> Public Variants() As BExDeSer_Variant
    End Structure
    ''' <summary>
    ''' Type of node containing data of single variant
    ''' </summary>
    Public Structure BExDeSer_Variant
        ''' <summary>
        ''' Variant technical name.
        ''' </summary>
        ''' <remarks>Item to be called using the item name.</remarks>
        <System.Xml.Serialization.XmlElement(ElementName:="PARAMNM", IsNullable:=False)> Public Paramnm As String
        ''' <remarks>Item to be called using the item name.</remarks>
        <System.Xml.Serialization.XmlElement(ElementName:="TXTLG", IsNullable:=True)> Public TxtLg As String
        ''' <remarks>Item to be called using the item name.</remarks>
        <System.Xml.Serialization.XmlElement(ElementName:="PERSONAL", IsNullable:=True)> Public Personal As String
    End Structure
End Class
