' Provides an ordered, case-insensitive keyed collection. KeyedCollectionBase pairs a Strings list
' of upper-cased keys, which fixes order and one-based positions, with a Hashtable from those keys
' to items, and every add, insert, move and remove updates both together. KeyedCollection exposes
' this for any object, while the serializable bases convert to and from SerializedObject strings
' and XML by handing each item to its own serializer and letting subclasses rebuild members
' through NewMember. StringCollection is the concrete serializable case, holding KeyValuePair
' items keyed by their own Key. The exception classes put the collection type and key in their
' messages.
Imports ZalvaRen.Utilities
Imports System.Xml

''' <summary>
''' Raised by lookups and removals of an absent key. Remove and the Move methods pass the key
''' already upper-cased, while the string GetItem passes it as the caller wrote it.
''' </summary>
Public Class KeyNotFoundException
    Inherits Exception

    Public Sub New(ByRef rzCollectionType As Type, ByVal rstrKey As String)
        MyBase.New("Collection type '" & rzCollectionType.Name & "'  , Key value '" & rstrKey & "'")
    End Sub
End Class

Public Class XMLKeyNotFoundException
    Inherits Exception

    ''' <summary>
    ''' Each part goes on its own tab-indented line with its value in single quotes (Chr(39));
    ''' rxmlNode must not be Nothing, because OuterXml is read from it.
    ''' </summary>
    Public Sub New(ByRef rzCollectionType As Type, ByVal rxmlNode As XmlNode, ByVal rstrKey As String)
        MyBase.New(ControlChars.CrLf & ControlChars.Tab & "Collection type:" & Chr(39) & rzCollectionType.Name & Chr(39) & _
                    ControlChars.CrLf & ControlChars.Tab & "Node:" & Chr(39) & rxmlNode.OuterXml & _
                    Chr(39) & ControlChars.CrLf & ControlChars.Tab & "Key:" & Chr(39) & rstrKey & Chr(39))
    End Sub
End Class

''' <summary>
''' Thrown by AddItem and Insert when the upper-cased key is already present, so "abc" and "ABC"
''' collide; the message shows the caller's casing.
''' </summary>
Public Class KeyAlreadyExistsException
    Inherits Exception

    Public Sub New(ByRef rzCollectionType As Type, ByVal rstrKey As String)
        MyBase.New("Collection type '" & rzCollectionType.Name & "', Key value '" & rstrKey & "'")
    End Sub
End Class

''' <summary>
''' Each entry is held twice: mzKeys gives order and position, and mzValues maps each key to its
''' item. Keys are stored upper-cased, which makes every lookup case-insensitive. Any member that
''' changes one structure must change the other, or Count (read from mzValues) and Key (read from
''' mzKeys) stop agreeing.
''' </summary>
Public MustInherit Class KeyedCollectionBase
    Protected mzKeys As New Strings
    Protected mzValues As New Hashtable

    ''' <summary>
    ''' Chooses how SortByKey compares keys; the numbers matter only as Select Case values.
    ''' </summary>
    Enum ge_CollectionKeyType
        eCollectionString = 1
        eCollectionNumeric = 2
        eCollectionDate = 3
    End Enum


    Public Sub New()

    End Sub

    ''' <summary>
    ''' Copies entries in the source's key order. Keys come back from Key already upper-cased and
    ''' are stored unchanged, and each item returned by GetItem is stored as it is, not cloned. With
    ''' Count 0 the loop is skipped and the collection stays empty.
    ''' </summary>
    Protected Sub New(ByVal roCopyFrom As KeyedCollectionBase)
        Me.New()

        Dim lintItemCount As Integer
        Dim lintListPointer As Integer
        Dim lstrKey As String

        lintItemCount = roCopyFrom.Count
        If lintItemCount > 0 Then
            For lintListPointer = 1 To lintItemCount
                lstrKey = roCopyFrom.Key(lintListPointer)
                mzValues.Add(lstrKey, roCopyFrom.GetItem(lintListPointer))
                mzKeys.Add(lstrKey)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Takes one-based positions and shifts them to mzKeys' zero-based ones; only the order
    ''' changes, since items stay attached to their keys. Example: Swap(1, 3) exchanges zero-based
    ''' entries 0 and 2.
    ''' </summary>
    Public Overridable Sub Swap(ByVal rintIndex1 As Integer, ByVal rintIndex2 As Integer)
        mzKeys.Swap(rintIndex1 - 1, rintIndex2 - 1)
    End Sub

    ''' <summary>
    ''' Appends at the end. The duplicate check runs before either structure is touched, so a failed
    ''' add leaves the collection as it was; a Nothing key fails at ToUpper.
    ''' </summary>
    Protected Overridable Sub AddItem(ByVal roItem As Object, ByVal rstrKey As String)

        Dim lstrUpperKey As String = rstrKey.ToUpper
        Dim lzType As System.Type

        If mzValues.ContainsKey(lstrUpperKey) Then
            lzType = Me.GetType()
            Throw New KeyAlreadyExistsException(lzType, rstrKey)
        End If

        mzValues.Add(lstrUpperKey, roItem)
        mzKeys.Add(lstrUpperKey)

    End Sub

    ''' <summary>
    ''' Same checks as AddItem, but the key goes to zero-based position rintIndex in mzKeys, which
    ''' is one-based position rintIndex + 1; 0 puts it first.
    ''' </summary>
    Protected Overridable Sub Insert(ByVal roItem As Object, ByVal rstrKey As String, ByVal rintIndex As Integer)

        Dim lstrUpperKey As String = rstrKey.ToUpper
        Dim lzType As System.Type

        If mzValues.ContainsKey(lstrUpperKey) Then
            lzType = Me.GetType()
            Throw New KeyAlreadyExistsException(lzType, rstrKey)
        End If

        mzValues.Add(lstrUpperKey, roItem)
        mzKeys.Insert(rintIndex, lstrUpperKey)

    End Sub

    Public Overridable Sub MoveToStart(ByVal rstrKey As String)
        Dim loItemCopy As Object
        Dim lstrUpperKey As String

        ' An empty rstrKey leaves lstrUpperKey as Nothing, and Hashtable.ContainsKey rejects
        ' Nothing with ArgumentNullException rather than reaching KeyNotFoundException.
        If rstrKey <> "" Then
            lstrUpperKey = rstrKey.ToUpper
        End If
        If Not mzValues.ContainsKey(lstrUpperKey) Then
            Throw New KeyNotFoundException(Me.GetType(), lstrUpperKey)
        End If

        ' The item is read before Remove drops it from mzValues; the overridable AddItemAfter then
        ' puts it back under the same key at position 0.
        loItemCopy = mzValues.Item(lstrUpperKey)
        Remove(lstrUpperKey)
        AddItemAfter(loItemCopy, lstrUpperKey, 0)
    End Sub

    Public Overridable Sub MoveToEnd(ByVal rstrKey As String)
        Dim loItemCopy As Object
        Dim lstrUpperKey As String

        If rstrKey <> "" Then
            lstrUpperKey = rstrKey.ToUpper
        End If
        If Not mzValues.ContainsKey(lstrUpperKey) Then
            Throw New KeyNotFoundException(Me.GetType(), lstrUpperKey)
        End If
        loItemCopy = mzValues.Item(lstrUpperKey)
        Remove(lstrUpperKey)
        ' Same remove-and-reinsert pattern as MoveToStart, but AddItem appends, so the item ends
        ' up last.
        AddItem(loItemCopy, lstrUpperKey)
    End Sub

    ''' <summary>
    ''' rintAddAfterPosition counts the items that remain after removal. Example with keys A, B, C,
    ''' D: MoveToAfterItem("A", 2) removes A, leaving B, C, D, then inserts at zero-based 2, giving
    ''' B, C, A, D.
    ''' </summary>
    Public Sub MoveToAfterItem(ByVal rstrKey As String, ByVal rintAddAfterPosition As Integer)
        Dim loItemCopy As Object
        Dim lstrUpperKey As String

        If rstrKey <> "" Then
            lstrUpperKey = rstrKey.ToUpper
        End If
        If Not mzValues.ContainsKey(lstrUpperKey) Then
            Throw New KeyNotFoundException(Me.GetType(), lstrUpperKey)
        End If
        ' Compared against Count before removal; a position at or beyond Count just moves the item
        ' to the end.
        If Count <= rintAddAfterPosition Then
            MoveToEnd(rstrKey)
        Else
            loItemCopy = mzValues.Item(lstrUpperKey)
            Remove(rstrKey)
            AddItemAfter(loItemCopy, rstrKey, rintAddAfterPosition)
        End If
    End Sub

    ''' <summary>
    ''' Replacing an existing key keeps its position and its stored key; only a new key is appended,
    ''' so no duplicate exception can arise.
    ''' </summary>
    Protected Overridable Sub AddReplaceItem(ByVal roItem As Object, ByVal rstrKey As String)
        Dim lstrUpperKey As String = rstrKey.ToUpper
        If mzValues.ContainsKey(lstrUpperKey) Then
            mzValues.Item(lstrUpperKey) = roItem
        Else
            mzKeys.Add(lstrUpperKey)
            mzValues.Add(lstrUpperKey, roItem)
        End If
    End Sub

    Protected Overridable Sub AddItemToStart(ByVal roItem As Object, ByVal rstrKey As String)
        ' Position 0 in mzKeys, so the new item becomes first.
        AddItemAfter(roItem, rstrKey, 0)
    End Sub


    Protected Overridable Sub AddItemAfter(ByVal roItem As Object, ByVal rstrKey As String, ByVal rintIndex As Integer)

        ' Routed through Insert, so the duplicate-key check applies here too.
        Insert(roItem, rstrKey, rintIndex)

    End Sub

    ''' <summary>
    ''' Reorders mzKeys only; items are found by key in mzValues, so they follow their keys without
    ''' being moved. Xor with rblnDescending flips every comparison. The default type is
    ''' eCollectionNumeric, which passes both keys to
    ''' GeneralWeltavelFunctions.CompareStrings_Is_A_gt_B.
    ''' </summary>
    Public Sub SortByKey(Optional ByVal reType As ge_CollectionKeyType = ge_CollectionKeyType.eCollectionNumeric, Optional ByVal rblnDescending As Boolean = False)

        ' Shell sort!
        Dim lintNumElements As Integer
        Dim lintShell As Integer
        Dim lblnContinue As Boolean
        Dim lintPointer1 As Integer
        Dim lblnSwap As Boolean
        Dim lstrTemp As String

        lintNumElements = mzKeys.Count
        ' The gap starts at half the count, and CInt rounds halves to even: 6 keys give gaps 3,
        ' then 2 (from 1.5), then 1, then 0 ends the loop; a single key gives gap 0 and no pass at
        ' all.
        lintShell = CInt(lintNumElements / 2)
        Do Until lintShell <= 0

            Do

                ' Passes at one gap repeat until a whole pass makes no swap; any swap clears this
                ' flag.
                lblnContinue = True

                For lintPointer1 = 0 To lintNumElements - 1 - lintShell

                    lblnSwap = False

                    Select Case reType

                        Case ge_CollectionKeyType.eCollectionString
                            ' Both keys are stored upper-cased, so this comparison ignores the
                            ' casing callers used.
                            If mzKeys(lintPointer1) > mzKeys(lintPointer1 + lintShell) Xor rblnDescending Then
                                lblnSwap = True
                            End If

                        Case ge_CollectionKeyType.eCollectionDate
                            ' Both keys must convert with CDate; a key that does not throws
                            ' InvalidCastException mid-sort and leaves the keys partly reordered.
                            If CDate(mzKeys(lintPointer1)) > CDate(mzKeys(lintPointer1 + lintShell)) Xor rblnDescending Then
                                lblnSwap = True
                            End If

                        Case ge_CollectionKeyType.eCollectionNumeric
                            Dim lstr1 As String
                            Dim lstr2 As String
                            lstr1 = mzKeys(lintPointer1)
                            lstr2 = mzKeys(lintPointer1 + lintShell)
                            If GeneralWeltavelFunctions.CompareStrings_Is_A_gt_B(lstr1, lstr2) Xor rblnDescending Then
                                lblnSwap = True
                            End If
                    End Select

                    If lblnSwap Then

                        ' cut from first and replace
                        lstrTemp = mzKeys(lintPointer1)
                        mzKeys(lintPointer1) = mzKeys(lintPointer1 + lintShell)
                        ' replace second
                        mzKeys(lintPointer1 + lintShell) = lstrTemp
                        ' at end
                        lblnContinue = False

                    End If
                Next

            Loop While Not lblnContinue

            ' Halving after each settled gap ends with a gap-1 pass repeated until no swap, which
            ' leaves the whole list ordered.
            lintShell = CInt(lintShell / 2)
        Loop

    End Sub

    ''' <summary>
    ''' rintIndex is one-based; the key returned is the stored upper-cased form, not the casing used
    ''' when adding.
    ''' </summary>
    Public Function Key(ByVal rintIndex As Integer) As String
        'Returns name of object at index

        Return mzKeys.Item(rintIndex - 1)

    End Function

    ''' <summary>
    ''' Returns the Strings list itself, so changes made through it reorder the collection without
    ''' touching mzValues.
    ''' </summary>
    Public ReadOnly Property Keys() As Strings
        Get
            'Returns array of indexes

            Return mzKeys
        End Get
    End Property

    ''' <summary>
    ''' Wraps mzKeys in a new KeyList on every call.
    ''' </summary>
    Public ReadOnly Property KeyList() As KeyList
        Get
            'Returns array of indexes

            Return New KeyList(mzKeys)
        End Get
    End Property

    ''' <summary>
    ''' One-based; the key is read from mzKeys first because mzValues is indexed by key.
    ''' </summary>
    Public Sub Remove(ByVal rintIndex As Integer)
        'Removes object at index

        mzValues.Remove(mzKeys.Item(rintIndex - 1))
        mzKeys.RemoveAt(rintIndex - 1)

    End Sub

    Public Sub Remove(ByVal rzKeys As KeyList)
        'Removes multiple keyed objects
        Dim lstrKey As String

        ' Each key goes through Remove(String), so the first missing key throws, and keys removed
        ' before it stay removed.
        For Each lstrKey In rzKeys
            Remove(lstrKey)
        Next

    End Sub

    Public Sub Remove(ByVal rstrKey As String)
        'Removes keyed object

        Dim lstrUpperKey As String

        ' An empty key leaves lstrUpperKey as Nothing, which ContainsKey rejects with
        ' ArgumentNullException.
        If rstrKey <> "" Then
            lstrUpperKey = rstrKey.ToUpper
        End If
        If Not mzValues.ContainsKey(lstrUpperKey) Then
            Throw New KeyNotFoundException(Me.GetType(), lstrUpperKey)
        End If
        mzKeys.Remove(lstrUpperKey)
        mzValues.Remove(lstrUpperKey)

    End Sub

    Public Sub RemoveAll()
        'Initialises a new collection of items

        mzKeys = New Strings
        ' Both structures are replaced rather than cleared, so an enumerator or Keys reference
        ' taken earlier still sees the old contents.
        mzValues = New Hashtable

    End Sub

    Public Sub RemoveIfExists(ByVal rzKeys As KeyList)
        'Removes multiple keyed objects
        Dim lstrKey As String

        ' Unlike Remove(KeyList), keys that are missing or empty are skipped.
        For Each lstrKey In rzKeys
            RemoveIfExists(lstrKey)
        Next

    End Sub

    Public Sub RemoveIfExists(ByVal rstrKey As String)
        'Removes keyed object if it exists

        If Exists(rstrKey) Then
            Remove(rstrKey)
        End If

    End Sub

    Public Function Exists(ByVal rstrKey As String) As Boolean
        'Returns true if key exists

        Dim lstrUpperKey As String

        ' Nothing also equals "" in VB, so a Nothing key returns False here instead of failing at
        ' ToUpper.
        If rstrKey = "" Then
            Exists = False
            Exit Function
        End If

        lstrUpperKey = rstrKey.ToUpper
        Exists = mzValues.Contains(lstrUpperKey)

    End Function

    ''' <summary>
    ''' Looks up the key at one-based position rintIndex, then the item stored under it.
    ''' </summary>
    Default Protected ReadOnly Property GetItem(ByVal rintIndex As Integer) As Object
        Get
            'Returns object at index

            Return mzValues.Item(mzKeys.Item(rintIndex - 1))

        End Get
    End Property

    Default Protected ReadOnly Property GetItem(ByVal rstrKey As String) As Object
        Get
            'Returns object with key
            Dim lstrUpperKey As String

            lstrUpperKey = rstrKey.ToUpper
            ' The exception gets the key as written by the caller, not the upper-cased form.
            If Not mzValues.ContainsKey(lstrUpperKey) Then
                Throw New KeyNotFoundException(Me.GetType(), rstrKey)
            End If

            GetItem = mzValues.Item(lstrUpperKey)

        End Get
    End Property

    ''' <summary>
    ''' Read from mzValues; equals the number of keys while both structures are updated together.
    ''' </summary>
    Public ReadOnly Property Count() As Integer
        Get
            ' Returns number of items in collection
            Return mzValues.Count
        End Get
    End Property

    Public Function GetEnumerator() As IEnumerator
        ' Yields items, not keys, in the current key order.
        Return New KeyedCollectionBaseEnumerator(mzKeys, mzValues)
    End Function

    ''' <summary>
    ''' Steps through mzKeys and looks each key up in the Hashtable for Current; both references are
    ''' captured at creation.
    ''' </summary>
    Private Class KeyedCollectionBaseEnumerator
        Implements IEnumerator
        Private mzKeys As Strings
        Private mzHashtable As Hashtable
        Private mzArrayEnumerator As IEnumerator

        Public Sub New(ByRef rzKeys As Strings, ByRef rzHashTable As Hashtable)
            mzKeys = rzKeys
            mzHashtable = rzHashTable
            mzArrayEnumerator = mzKeys.GetEnumerator
        End Sub

        Public ReadOnly Property Current() As Object Implements System.Collections.IEnumerator.Current
            Get
                Return mzHashtable.Item(mzArrayEnumerator.Current)
            End Get
        End Property

        Public Function MoveNext() As Boolean Implements System.Collections.IEnumerator.MoveNext
            Return mzArrayEnumerator.MoveNext
        End Function

        Public Sub Reset() Implements System.Collections.IEnumerator.Reset
            mzArrayEnumerator.Reset()
        End Sub
    End Class

End Class




''' <summary>
''' Every item must implement IWeltavelSerializable, or the cast in SerializeObject fails. Keys are
''' not saved, so NewMember must rebuild each key from its item.
''' </summary>
<Serializable()> Public MustInherit Class SerializableKeyedCollectionBase
    Inherits KeyedCollectionBase
    Implements System.Runtime.Serialization.ISerializable
    Implements IWeltavelSerializable

    ''' <summary>
    ''' Called by the SerializedObject constructor once per saved item, in saved order.
    ''' </summary>
    Protected MustOverride Sub NewMember(ByRef rzSerializedObject As SerializedObject)

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal rzObjects As SerializableKeyedCollectionBase)
        MyBase.New(rzObjects)
    End Sub

    Protected Overloads Sub AddItem(ByVal rzSerializableObject As IWeltavelSerializable, ByVal rstrKey As String)
        MyBase.AddItem(rzSerializableObject, rstrKey)
    End Sub

    Protected Overloads Sub AddReplaceItem(ByVal rzSerializableObject As IWeltavelSerializable, ByVal rstrKey As String)
        MyBase.AddReplaceItem(rzSerializableObject, rstrKey)
    End Sub

    Protected Overloads Sub AddItemAfter(ByVal rzSerializableObject As IWeltavelSerializable, ByVal rstrKey As String, ByVal rintIndex As Integer)
        MyBase.AddItemAfter(rzSerializableObject, rstrKey, rintIndex)
    End Sub

    Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData

        ' Binary serialization stores the whole collection as one string named BASE, built by
        ' SerializeObject.
        info.AddValue("BASE", SerializeObject.ToString, GetType(String))

    End Sub

    ''' <summary>
    ''' Each string in Values is one item's serialized form, parsed back into a SerializedObject
    ''' before NewMember sees it; Me.New() runs first.
    ''' </summary>
    Public Sub New(ByRef rzSerializedObject As SerializedObject)
        Me.New()

        Dim lstrValue As String
        Dim lzSerializedObject As SerializedObject

        For Each lstrValue In rzSerializedObject.Values
            lzSerializedObject = New SerializedObject(lstrValue)
            NewMember(lzSerializedObject)
        Next

    End Sub

    ''' <summary>
    ''' Writes the runtime type name, then one string per item in the current key order, so
    ''' reordering before saving changes the saved order.
    ''' </summary>
    Public Function SerializeObject() As SerializedObject Implements IWeltavelSerializable.SerializeObject

        Dim lstrKey As String
        Dim lzSerializedItem As SerializedObject

        SerializeObject = New SerializedObject(Me.GetType.Name, Nothing)

        For Each lstrKey In mzKeys
            lzSerializedItem = CType(mzValues.Item(lstrKey), IWeltavelSerializable).SerializeObject
            SerializeObject.Values.Add(lzSerializedItem.ToString)
        Next

    End Function

End Class

''' <summary>
''' Adds XML conversion on top of the string form, with a second NewMember overload that subclasses
''' must also supply.
''' </summary>
<Serializable()> Public MustInherit Class XMLSerializableKeyedCollectionBase
    Inherits SerializableKeyedCollectionBase
    Implements IWeltavelSerializableXML

    Protected Overloads MustOverride Sub NewMember(ByRef rzXMLSerializedObject As XMLSerializedObject)

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal rzObjects As SerializableKeyedCollectionBase)
        MyBase.New(rzObjects)
    End Sub
    Protected Overloads Sub AddItem(ByVal rzSerializableObject As IWeltavelSerializable, ByVal rstrKey As String)
        MyBase.AddItem(rzSerializableObject, rstrKey)
    End Sub
    Protected Overloads Sub AddItem(ByVal rzXMLSerializableObject As IWeltavelSerializableXML, ByVal rstrKey As String)
        ' The CType makes this call resolve to the IWeltavelSerializable overload, so XML-capable
        ' items are stored the same way.
        MyBase.AddItem(CType(rzXMLSerializableObject, IWeltavelSerializable), rstrKey)
    End Sub

    Protected Overloads Sub AddReplaceItem(ByVal rzSerializableObject As IWeltavelSerializable, ByVal rstrKey As String)
        MyBase.AddReplaceItem(rzSerializableObject, rstrKey)
    End Sub

    Protected Overloads Sub AddItemAfter(ByVal rzSerializableObject As IWeltavelSerializable, ByVal rstrKey As String, ByVal rintIndex As Integer)
        MyBase.AddItemAfter(rzSerializableObject, rstrKey, rintIndex)
    End Sub

    Public Sub New(ByRef rzSerializedObject As SerializedObject)
        MyBase.New(rzSerializedObject)
    End Sub

    Public Sub New(ByRef rzXMLSerializedObject As XMLSerializedObject)
        Me.New()

        Dim lzXMLSerializedObject As XMLSerializedObject

        ' Each child from GetSerializedObjects goes to the XML NewMember overload, in the order
        ' returned.
        For Each lzXMLSerializedObject In rzXMLSerializedObject.GetSerializedObjects
            NewMember(lzXMLSerializedObject)
        Next

    End Sub

    Public Function XMLSerializeObject(ByRef rzXMLSerializer As WeltavelXMLSerializer) As XmlNode Implements IWeltavelSerializableXML.XMLSerializeObject
        ' Passes both the key list and the item table to the serializer, unlike the string form,
        ' which writes only items.
        Return rzXMLSerializer.CreateObjectNode(Me.GetType.Name, Nothing, mzKeys, mzValues)
    End Function

End Class

''' <summary>
''' Collection for items of any type: Add throws on a duplicate key, while AddReplace overwrites in
''' place.
''' </summary>
Public Class KeyedCollection
    Inherits KeyedCollectionBase

    Public Sub New()
        MyBase.New()
    End Sub

    Public Overloads Sub Add(ByVal roItem As Object, ByVal rstrKey As String)
        MyBase.AddItem(roItem, rstrKey)
    End Sub
    Public Overloads Sub AddReplace(ByVal roItem As Object, ByVal rstrKey As String)
        MyBase.AddReplaceItem(roItem, rstrKey)
    End Sub
    Default Public ReadOnly Overloads Property Item(ByVal rintIndex As Integer) As Object
        Get
            Return MyBase.GetItem(rintIndex)
        End Get
    End Property
    Default Public ReadOnly Overloads Property Item(ByVal rstrKey As String) As Object
        Get
            Return MyBase.GetItem(rstrKey)
        End Get
    End Property

End Class

''' <summary>
''' Holds KeyValuePair items keyed by each pair's Key and exposes the Value string through Item.
''' </summary>
Public Class StringCollection
    Inherits XMLSerializableKeyedCollectionBase


    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByRef rzSerializedObject As SerializedObject)
        MyBase.New(rzSerializedObject)
    End Sub

    Public Sub New(ByRef rzXMLSerializedObject As XMLSerializedObject)
        MyBase.New(rzXMLSerializedObject)
    End Sub

    Protected Overrides Sub NewMember(ByRef rzSerializedObject As SerializedObject)
        ' The rebuilt pair supplies its own key, so the key is restored on load.
        Me.Add(New KeyValuePair(rzSerializedObject))
    End Sub
    Protected Overrides Sub NewMember(ByRef rzXMLSerializedObject As XMLSerializedObject)
        Me.Add(New KeyValuePair(rzXMLSerializedObject))
    End Sub

    ''' <summary>
    ''' Value comes first and key second, the reverse of KeyValuePair's constructor.
    ''' </summary>
    Public Overloads Sub Add(ByVal rstrString As String, ByVal rstrKey As String)
        Me.Add(New KeyValuePair(rstrKey, rstrString))
    End Sub
    Public Overloads Sub Add(ByRef rzKeyValue As KeyValuePair)
        AddItem(rzKeyValue, rzKeyValue.Key)
    End Sub

    Public Overloads Sub AddReplace(ByVal rstrString As String, ByVal rstrKey As String)
        Me.AddReplace(New KeyValuePair(rstrKey, rstrString))
    End Sub
    Public Overloads Sub AddReplace(ByRef rzKeyValue As KeyValuePair)
        AddReplaceItem(rzKeyValue, rzKeyValue.Key)
    End Sub

    ''' <summary>
    ''' Returns the Value string, not the pair; KeyValue gives the whole pair.
    ''' </summary>
    Default Public ReadOnly Overloads Property Item(ByVal rintIndex As Integer) As String
        Get
            Return CType(MyBase.GetItem(rintIndex), KeyValuePair).Value
        End Get
    End Property
    Default Public ReadOnly Overloads Property Item(ByVal rstrObjID As String) As String
        Get
            Return CType(MyBase.GetItem(rstrObjID), KeyValuePair).Value
        End Get
    End Property

    Public ReadOnly Overloads Property KeyValue(ByVal rintIndex As Integer) As KeyValuePair
        Get
            Return CType(MyBase.GetItem(rintIndex), KeyValuePair)
        End Get
    End Property

End Class

''' <summary>
''' A string pair fixed at construction. Both serialized forms store key then value: positions 0 and
''' 1 in the string form, Key and Value nodes in XML, and each reading constructor must match its
''' writer.
''' </summary>
<Serializable()> Public Class KeyValuePair
    Implements System.Runtime.Serialization.ISerializable
    Implements IWeltavelSerializableXML


    Private mstrKey As String
    Private mstrValue As String

    Sub New(ByVal rstrKey As String, ByVal rstrValue As String)
        mstrKey = rstrKey
        mstrValue = rstrValue
    End Sub

    Public Overridable Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData

        ' Same single BASE string convention as the collections.
        info.AddValue("BASE", SerializeObject.ToString, GetType(String))

    End Sub

    Public Sub New(ByRef rzSerializedObject As SerializedObject)
        ' Reads by position, matching SerializeObject's argument order of key then value.
        mstrKey = rzSerializedObject.Values.Item(0)
        mstrValue = rzSerializedObject.Values.Item(1)
    End Sub

    Public Function SerializeObject() As SerializedObject Implements IWeltavelSerializable.SerializeObject
        Return New SerializedObject(Me.GetType.Name, Nothing, mstrKey, mstrValue)
    End Function

    Public Sub New(ByRef rzXMLSerializedObject As XMLSerializedObject)
        ' Node names must match those written by XMLSerializeObject.
        mstrKey = rzXMLSerializedObject.GetValue("Key")
        mstrValue = rzXMLSerializedObject.GetValue("Value")
    End Sub

    Public Function XMLSerializeObject(ByRef rzXMLSerializer As WeltavelXMLSerializer) As XmlNode Implements IWeltavelSerializableXML.XMLSerializeObject
        Return rzXMLSerializer.CreateObjectNode(Me.GetType.Name, Nothing, _
            rzXMLSerializer.CreateNode("Key", mstrKey), _
            rzXMLSerializer.CreateNode("Value", mstrValue))

    End Function

    Public ReadOnly Property Key() As String
        Get
            Return mstrKey
        End Get
    End Property

    Public ReadOnly Property Value() As String
        Get
            Return mstrValue
        End Get
    End Property

End Class
