''' <summary>
''' Builds XmlElement trees for objects that serialize themselves. An object's XMLSerializeObject
''' receives this serializer and calls back one of the CreateObjectNode overloads, which wrap its
''' values in an SO element, and members are serialized recursively through the same instance. Every
''' element is created from the one private XmlDocument, which all nodes of a tree must share. The
''' shared GetXMLFormattedString functions render a tree or XML text by loading it into a fresh
''' instance's document and saving it to memory. XMLSerializedObjectList is a list typed to
''' XMLSerializedObject.
''' </summary>
Public Class WeltavelXMLSerializer
    ''' <summary>
    ''' Owner of every node this instance makes; XmlDocument rejects appending a node created by
    ''' another document, so callers must pass this same serializer down to their members.
    ''' </summary>
    Private mzXMLDoc As New Xml.XmlDocument

#Region "Node Creation Functions"
    Public Function CreateNode(ByVal rstrKey As String, ByVal rstrValue As String) As Xml.XmlNode

        Dim lzNewNode As Xml.XmlElement

        lzNewNode = mzXMLDoc.CreateElement(rstrKey)
        ' InnerText escapes markup characters such as < and &, so any value is stored as text, not
        ' parsed.
        lzNewNode.InnerText = rstrValue
        Return lzNewNode

    End Function

    Public Function CreateNode(ByVal rstrKey As String, ByVal rzXMLSerializableObject As IWeltavelSerializableXML) As Xml.XmlNode

        Dim lzNewNode As Xml.XmlElement

        lzNewNode = mzXMLDoc.CreateElement(rstrKey)
        ' A Nothing object leaves an empty element named by the key.
        If Not rzXMLSerializableObject Is Nothing Then
            lzNewNode.AppendChild(rzXMLSerializableObject.XMLSerializeObject(Me))
        End If
        Return lzNewNode

    End Function
#End Region

#Region "Object Creation Functions"
    Private Function CreateNodeBits(ByVal rstrClassName As String, ByRef rzSerializedBaseClass As Xml.XmlNode, ByRef rzValues As Xml.XmlElement) As Xml.XmlNode

        Dim lzNewNode As Xml.XmlElement
        Dim lzBaseClass As Xml.XmlElement

        ' Result shape: <SO ClassName=...><BaseClass/><Values>...</Values></SO>. BaseClass is
        ' always written, empty when there is no base-class node, so readers can count on it.
        lzNewNode = mzXMLDoc.CreateElement("SO")
        lzNewNode.SetAttribute("ClassName", rstrClassName)
        lzBaseClass = mzXMLDoc.CreateElement("BaseClass")
        lzNewNode.AppendChild(lzBaseClass)
        If Not rzSerializedBaseClass Is Nothing Then
            lzBaseClass.AppendChild(rzSerializedBaseClass)
        End If
        lzNewNode.AppendChild(rzValues)
        Return lzNewNode

    End Function

    Public Function CreateObjectNode(ByVal rstrClassName As String, _
                                        ByRef rzSerializedBaseClass As Xml.XmlNode, _
                                        ByVal ParamArray rzNodes() As Xml.XmlNode) As Xml.XmlNode

        Dim lzValues As Xml.XmlElement
        Dim lzNode As Xml.XmlNode

        lzValues = mzXMLDoc.CreateElement("Values")
        ' Nodes are appended in argument order, and each must come from this serializer's
        ' document.
        For Each lzNode In rzNodes
            lzValues.AppendChild(lzNode)
        Next lzNode

        Return CreateNodeBits(rstrClassName, rzSerializedBaseClass, lzValues)

    End Function

    ''' <summary>
    ''' Keys are taken in ArrayList order and looked up in the Hashtable. Every key must be present
    ''' there, and its value must implement IWeltavelSerializableXML.
    ''' </summary>
    Public Function CreateObjectNode(ByVal rstrClassName As String, _
                                    ByRef rzSerializedBaseClass As Xml.XmlNode, _
                                    ByVal rzKeys As Collections.ArrayList, _
                                    ByVal rzValues As Collections.Hashtable) As Xml.XmlNode

        Dim lzValues As Xml.XmlElement
        Dim lzElementNAMED_ITEM As Xml.XmlElement
        Dim lstrKey As String

        lzValues = mzXMLDoc.CreateElement("Values")
        For Each lstrKey In rzKeys
            lzElementNAMED_ITEM = mzXMLDoc.CreateElement("Item")
            ' The key goes in an attribute, so the element name stays the fixed "Item" whatever
            ' characters the key holds.
            lzElementNAMED_ITEM.SetAttribute("key", lstrKey)
            lzElementNAMED_ITEM.AppendChild(CType(rzValues(lstrKey), IWeltavelSerializableXML).XMLSerializeObject(Me))
            lzValues.AppendChild(lzElementNAMED_ITEM)
        Next

        Return CreateNodeBits(rstrClassName, rzSerializedBaseClass, lzValues)

    End Function

    Public Function CreateObjectNode(ByVal rstrClassName As String, _
                                        ByRef rzSerializedBaseClass As Xml.XmlNode, _
                                        ByVal rzValues As XMLSerializableTypedArrayList) As Xml.XmlNode

        Dim lzValues As Xml.XmlElement
        Dim lintArrayElement As Integer
        Dim lzItem As Xml.XmlElement

        lzValues = mzXMLDoc.CreateElement("Values")
        ' Element names are 1-based while the list is 0-based: three members give Item1, Item2 and
        ' Item3, each wrapping that member's own SO node.
        For lintArrayElement = 1 To rzValues.Count
            lzItem = mzXMLDoc.CreateElement("Item" & lintArrayElement)
            lzItem.AppendChild(CType(rzValues(lintArrayElement - 1), IWeltavelSerializableXML).XMLSerializeObject(Me))
            lzValues.AppendChild(lzItem)
        Next lintArrayElement

        Return CreateNodeBits(rstrClassName, rzSerializedBaseClass, lzValues)

    End Function

    Public Function CreateObjectNode(ByVal rstrClassName As String, _
                                        ByRef rzSerializedBaseClass As Xml.XmlNode, _
                                        ByVal rzValues As Strings) As Xml.XmlNode

        Dim lzValues As Xml.XmlElement
        Dim lintArrayElement As Integer
        Dim lzValue As Xml.XmlElement

        lzValues = mzXMLDoc.CreateElement("Values")
        For lintArrayElement = 1 To rzValues.Count
            lzValue = mzXMLDoc.CreateElement("Value" & lintArrayElement)
            ' Example: a Strings holding "a" and "b" gives <Value1>a</Value1><Value2>b</Value2>.
            lzValue.InnerText = rzValues(lintArrayElement - 1)
            lzValues.AppendChild(lzValue)
        Next lintArrayElement

        Return CreateNodeBits(rstrClassName, rzSerializedBaseClass, lzValues)

    End Function
#End Region

#Region "Global Simple Function"
    Public Shared Function GetXMLFormattedString(ByVal rzIWeltavelSerializableXML As IWeltavelSerializableXML) As String

        Dim lzWeltavelXMLSerialiser As New WeltavelXMLSerializer
        Dim lzMemStream As System.IO.MemoryStream
        Dim lzStreamReader As System.IO.StreamReader

        ' The tree is built in the new instance's own document, then its OuterXml is reloaded so
        ' the object's node becomes the document root.
        lzWeltavelXMLSerialiser.mzXMLDoc.LoadXml(rzIWeltavelSerializableXML.XMLSerializeObject(lzWeltavelXMLSerialiser).OuterXml)

        lzMemStream = New System.IO.MemoryStream
        lzWeltavelXMLSerialiser.mzXMLDoc.Save(lzMemStream)
        ' Save leaves the stream at its end; without rewinding, ReadToEnd would return an empty
        ' string.
        lzMemStream.Position = 0
        lzStreamReader = New System.IO.StreamReader(lzMemStream)
        Return lzStreamReader.ReadToEnd

    End Function

    Public Shared Function GetXMLFormattedString(ByVal rstrXMLUnformattedString As String) As String
        ' A bit weird but does allow the ensuring that XML format does not change in the future.
        ' i.e. If XML save format changes, we get the changes just by loading and saving the string.

        Dim lzWeltavelXMLSerialiser As New WeltavelXMLSerializer
        Dim lzMemStream As System.IO.MemoryStream
        Dim lzStreamReader As System.IO.StreamReader

        ' LoadXml throws XmlException when the text is not well-formed.
        lzWeltavelXMLSerialiser.mzXMLDoc.LoadXml(rstrXMLUnformattedString)

        lzMemStream = New System.IO.MemoryStream
        lzWeltavelXMLSerialiser.mzXMLDoc.Save(lzMemStream)
        lzMemStream.Position = 0
        lzStreamReader = New System.IO.StreamReader(lzMemStream)
        Return lzStreamReader.ReadToEnd

    End Function
#End Region

End Class

Public Class XMLSerializedObjectList
    Inherits TypedArrayList

    Public Sub Add(ByVal rzXMLSerializedObject As XMLSerializedObject)

        MyBase.Add(rzXMLSerializedObject)

    End Sub

    Public Sub Insert(ByVal rintPos As Integer, ByVal rzXMLSerializedObject As XMLSerializedObject)

        MyBase.Insert(rintPos, rzXMLSerializedObject)

    End Sub

    ' Properties
    Default Public Shadows ReadOnly Property Item(ByVal rintIndex As Integer) As XMLSerializedObject
        Get
            ' DirectCast throws InvalidCastException for an element of any other type.
            Item = DirectCast(MyBase.Item(rintIndex), XMLSerializedObject)
        End Get
    End Property

End Class
