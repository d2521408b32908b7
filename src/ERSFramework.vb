' Declares the serialization contracts and shared codes. A serializable type returns a
' SerializedObject. Its XML form also builds an XmlNode through a serializer it receives by
' reference.
Option Explicit On 


#Region " Imports "

Imports System.Xml

#End Region

#Region " Interfaces "

Public Interface IWeltavelSerializable

    Function SerializeObject() As Global.AdminSystem.SerializedObject

End Interface

Public Interface IWeltavelSerializableXML
    Inherits IWeltavelSerializable

    Function XMLSerializeObject(ByRef rzXMLSerializer As Global.AdminSystem.WeltavelXMLSerializer) As XmlNode

End Interface

#End Region

#Region " Enumerations "

Public Enum ObjectAction
    Create
    Update
    Delete
End Enum

Public Enum ge_CIDetail
    eNone
    eObjectSpec
    eBasic
    eUserData
    ePartialLinks
    eFullLinks
End Enum

Public Enum ge_CILinkDetail
    eLinkedObjectID
    eBasic
    eUserData
End Enum

''' <summary>
''' Converting a Boolean with CInt gives -1 for True, which is eUndecided here, so Booleans must be
''' mapped case by case.
''' </summary>
Public Enum ge_TriState
    eTrue = 1
    eFalse = 0
    eUndecided = -1
End Enum

Public Enum ge_BasicObjectType
    CI = 1
    CIV = 2
    LINK = 3
End Enum

Public Enum ge_TransDetail
    eActions = 1
End Enum

#End Region
