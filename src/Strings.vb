Option Explicit On 

#Region " ADMIN TypedArrayList Base Classes "

Public MustInherit Class TypedArrayList
	Inherits ArrayList
	
#Region " Type-Safe ArrayList Support (Courtsey Infragistics white paper 5_21_02) "

	Private Sub Add(ByRef obj As Object)
	End Sub

	Private Sub AddRange(ByVal c As System.Collections.ICollection)
	End Sub

	Private Sub Insert(ByVal index As Integer, ByVal obj As Object)
	End Sub

	Private Sub InsertRange(ByVal index As Integer, ByVal c As System.Collections.ICollection)
	End Sub

	Private ReadOnly Property Item(ByVal index As Integer) As Object
		Get
		End Get
	End Property

#End Region

End Class

<Serializable()> Public MustInherit Class SerializableTypedArrayList
	Inherits TypedArrayList
	Implements System.Runtime.Serialization.ISerializable, IWeltavelSerializable

	Protected Sub New()
	End Sub

	Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
		Me.New(New SerializedObject(info.GetString("BASE")))
	End Sub

	Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
		' The whole list is stored as one string, the SerializeObject text, under the key "BASE".
		info.AddValue("BASE", Me.SerializeObject.ToString(), GetType(String))
	End Sub

	Public Sub New(ByRef rzSerializedObject As SerializedObject)
		Me.New()
		Dim lMember As String
		Dim lMemberSO As SerializedObject
		For Each lMember In rzSerializedObject.Values
			' Each value is the text of one member's SerializedObject, as written by
			' SerializeObject, and is parsed back before NewMember adds it.
			lMemberSO = New SerializedObject(lMember)
			Me.NewMember(lMemberSO)
		Next
	End Sub

	Public Function SerializeObject() As SerializedObject Implements IWeltavelSerializable.SerializeObject
		Dim lzSO As New SerializedObject(Me.GetType.Name, Nothing)
		Dim lzMember As IWeltavelSerializable
		Dim lstrValue As String
		' Every member must implement IWeltavelSerializable. The result is named by the runtime
		' type, so a derived list serializes under its own name.
		For Each lzMember In Me
			lstrValue = lzMember.SerializeObject.ToString
			lzSO.Values.Add(lstrValue)
		Next
		Return lzSO
	End Function

	Protected MustOverride Sub NewMember(ByRef rzSerializedObject As SerializedObject)

End Class

<Serializable()> Public MustInherit Class XMLSerializableTypedArrayList
	Inherits SerializableTypedArrayList
	Implements IWeltavelSerializableXML

	Protected Sub New()
		MyBase.New()
	End Sub

	Public Sub New(ByRef rzXMLSerializedObject As XMLSerializedObject)
		Me.New()
		Dim lXMLSerializedObject As XMLSerializedObject
		For Each lXMLSerializedObject In rzXMLSerializedObject.GetSerializedObjects
			Me.NewMember(lXMLSerializedObject)
		Next
	End Sub

	Public Overloads Function XMLSerializeObject(ByRef rzXMLSerializer As WeltavelXMLSerializer) As System.Xml.XmlNode Implements IWeltavelSerializableXML.XMLSerializeObject
		Return rzXMLSerializer.CreateObjectNode(Me.GetType.Name, Nothing, Me)
	End Function

	Protected MustOverride Overloads Sub NewMember(ByRef rzXMLSerializedObject As XMLSerializedObject)

	Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
		MyBase.New(info, context)
	End Sub

	Public Sub New(ByRef rzSerializedObject As SerializedObject)
		MyBase.New(rzSerializedObject)
	End Sub

End Class

#End Region

''' <summary>
''' Items keep insertion order and may repeat. Only AddIfNotPresent avoids duplicates, and only the
''' delimited constructors drop empty entries.
''' </summary>
<Serializable()> Public Class Strings
	Inherits ArrayList
	Implements System.Runtime.Serialization.ISerializable, IWeltavelSerializableXML

	' index for BatchingMethods
	Private mintBatchPointer As Integer

#Region " CONTRUCTORS "

	Public Sub New()
		mintBatchPointer = 0
	End Sub

	Public Sub New(ByVal rstrCSV As String)
		Me.New(rstrCSV, False)
	End Sub

	Public Sub New(ByVal rstrCSV As String, ByVal rblnTrimSpaces As Boolean)
		Me.New(rstrCSV, ","c, rblnTrimSpaces)
	End Sub

	Public Sub New(ByVal rzArrayList As ArrayList)
		Me.New()
		Me.Add(rzArrayList)
	End Sub

	Public Sub New(ByVal rstrString As String())
		Me.New()
		Me.Add(rstrString)
	End Sub

	Public Sub New(ByVal rstrDelimitedList As String, ByVal rchrDelimiter As Char, ByVal rblnTrimSpaces As Boolean)
		Me.New()
		' no need check for nothing on split
		'http://www.devnewsgroups.net/group/microsoft.public.dotnet.languages.csharp/topic3935.aspx
		If rstrDelimitedList = "" Then Exit Sub
		' Empty entries are dropped after optional trimming, so "a,,b" gives a and b. Trimming
		' removes only space characters: " , b" with trimming gives just "b", while without it
		' both " " and " b" are kept.
		Dim lastrStrings As String() = rstrDelimitedList.Split(rchrDelimiter)
		Dim lstrString As String
		For Each lstrString In lastrStrings
			If rblnTrimSpaces Then lstrString = lstrString.Trim(" "c)
			If lstrString <> "" Then
				Me.Add(lstrString)
			End If
		Next
	End Sub

	Public Sub New(ByVal rstrDelimitedList As String, ByVal rstrSingleDelimiterChar As String, ByVal rblnTrimSpaces As Boolean)
		Me.New()
		If rstrDelimitedList = "" Then Exit Sub
		' This is the Visual Basic Split, which matches the delimiter as a whole string, so a
		' delimiter such as ", " counts as one separator.
		Dim lastrStrings As String() = Split(rstrDelimitedList, rstrSingleDelimiterChar)
		Dim lstrString As String
		For Each lstrString In lastrStrings
			If rblnTrimSpaces Then lstrString = lstrString.Trim(" "c)
			If lstrString <> "" Then
				Me.Add(lstrString)
			End If
		Next
	End Sub

#End Region

#Region " SERIALIZATION "

	Public Sub New(ByRef rzSerializedData As SerializedData)
		mintBatchPointer = 0
		Dim lstrString As String
		For Each lstrString In rzSerializedData.Values
			Me.Add(lstrString)
		Next
	End Sub

	Public Sub New(ByRef rzSerializedObject As SerializedObject)
		mintBatchPointer = 0
		Dim lstrString As String
		' Values are added exactly as stored, with no trimming and no removal of empty entries.
		For Each lstrString In rzSerializedObject.Values
			Me.Add(lstrString)
		Next
	End Sub

	Public Sub New(ByRef rzXMLSerializedObject As XMLSerializedObject)
		mintBatchPointer = 0
		Dim lstring As String
		For Each lstring In rzXMLSerializedObject.GetValues
			Me.Add(lstring)
		Next
	End Sub

	Public Overloads Function XMLSerializeObject(ByRef rzXMLSerializer As WeltavelXMLSerializer) As System.Xml.XmlNode Implements IWeltavelSerializableXML.XMLSerializeObject
		Return rzXMLSerializer.CreateObjectNode(Me.GetType.Name, Nothing, Me)
	End Function

	Public Function SerializeData() As SerializedData
		Dim lzoSerializedOutput As New SerializedData
		Dim lstring As String
		For Each lstring In Me
			lzoSerializedOutput.Values.Add(lstring)
		Next
		Return lzoSerializedOutput
	End Function

	Public Function SerializeObject() As SerializedObject Implements IWeltavelSerializable.SerializeObject
		' The result is named by the runtime type, so a KeyList serializes as "KeyList".
		' SerializeData writes the same values with no name.
		Dim lzoSerializedOutput As New SerializedObject(Me.GetType.Name, Nothing)
		Dim lstring As String
		For Each lstring In Me
			lzoSerializedOutput.Values.Add(lstring)
		Next
		Return lzoSerializedOutput
	End Function

#End Region

#Region " SERIALIZATION - WELTAVEL SERIALIZABLE - BINARY "

	Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
		Me.New(New SerializedObject(info.GetString("BASE")))
	End Sub

	Public Overridable Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
		' Only the items are stored, as SerializeObject text under "BASE"; the batch pointer is
		' not kept.
		info.AddValue("BASE", Me.SerializeObject.ToString(), GetType(String))
	End Sub

#End Region

#Region " ADD MEMBERS "

	Public Sub Add(ByRef rstrString As String)
		MyBase.Add(rstrString)
	End Sub

	Public Sub Add(ByRef rzStrings As Strings)
		If rzStrings Is Nothing Then Exit Sub
		Dim lstrString As String
		For Each lstrString In rzStrings
			MyBase.Add(lstrString)
		Next
	End Sub

	Public Sub Add(ByRef rzArrayList As ArrayList)
		If rzArrayList Is Nothing Then Exit Sub
		Dim lstrString As String
		For Each lstrString In rzArrayList
			MyBase.Add(lstrString)
		Next
	End Sub

	Public Sub Add(ByVal rstrString() As String)
		If rstrString Is Nothing Then Exit Sub
		Dim lstring As String
		For Each lstring In rstrString
			MyBase.Add(lstring)
		Next
	End Sub

	Public Sub Add(ByRef rstrDelimitedList As String, ByVal rchrDelimiter As Char, ByVal rblnTrimSpaces As Boolean)
		' uses new constructor
		Dim lzStrings As New Strings(rstrDelimitedList, rchrDelimiter, rblnTrimSpaces)
		Me.Add(lzStrings)
	End Sub

	Public Sub Add(ByRef rstrDelimitedList As String, ByVal rstrSingleDelimiterChar As String, ByVal rblnTrimSpaces As Boolean)
		' uses new constructor
		Dim lzStrings As New Strings(rstrDelimitedList, rstrSingleDelimiterChar, rblnTrimSpaces)
		Me.Add(lzStrings)
	End Sub

#End Region

#Region " ADD if not present MEMBERS "

	Public Sub AddIfNotPresent(ByRef rstrString As String)
		' Contains compares string values, case-sensitive. Each add checks the list as it grows,
		' so duplicates inside the input collapse too: adding "a,b,a" to an empty list gives a and
		' b.
		If Not MyBase.Contains(rstrString) Then MyBase.Add(rstrString)
	End Sub

	Public Sub AddIfNotPresent(ByRef rzStrings As Strings)
		If rzStrings Is Nothing Then Exit Sub
		Dim lstrString As String
		For Each lstrString In rzStrings
			Me.AddIfNotPresent(lstrString)
		Next
	End Sub

	Public Sub AddIfNotPresent(ByRef rzArrayList As ArrayList)
		If rzArrayList Is Nothing Then Exit Sub
		Dim lstrString As String
		For Each lstrString In rzArrayList
			Me.AddIfNotPresent(lstrString)
		Next
	End Sub

	Public Sub AddIfNotPresent(ByRef rstrString() As String)
		If rstrString Is Nothing Then Exit Sub
		Dim lstring As String
		For Each lstring In rstrString
			Me.AddIfNotPresent(lstring)
		Next
	End Sub

	Public Sub AddIfNotPresent(ByRef rstrDelimitedList As String, ByVal rchrDelimiter As Char, ByVal rblnTrimSpaces As Boolean)
		' uses new constructor
		Dim lzStrings As New Strings(rstrDelimitedList, rchrDelimiter, rblnTrimSpaces)
		Me.AddIfNotPresent(lzStrings)
	End Sub

#End Region

#Region " EXISTS, REMOVE, REMOVEIFPRESENT "

	Public Function Exists(ByVal rstrString As String) As Boolean
		Return MyBase.Contains(rstrString)
	End Function

	Public Sub Remove(ByVal rstrString As String)
		MyBase.Remove(rstrString)
	End Sub

	Public Sub RemoveIfPresent(ByVal rstrString As String)
		If Exists(rstrString) Then MyBase.Remove(rstrString)
	End Sub

#End Region

#Region " RETURN MODIFIED SUBSETS OF THE STRINGS "

	Public Function GetSubset_StartsWith(ByVal rstrStartsWith As String) As Strings
		Dim lzStringsOut As New Strings
		Dim lstring As String
		For Each lstring In Me
			' A prefix of "" matches every item. The comparison is case-sensitive, and a Nothing
			' item throws.
			If lstring.StartsWith(rstrStartsWith) Then
				lzStringsOut.Add(lstring)
			End If
		Next
		Return lzStringsOut
	End Function

	Public Function ToUpper() As Strings
		Dim lzStrings As New Strings
		Dim lstring As String
		For Each lstring In Me
			lzStrings.Add(lstring.ToUpper)
		Next
		Return lzStrings
	End Function

#End Region

#Region " ITEM TRIM PROCEDURES "

	''' <summary>
	'''   Trims both start and end spaces
	''' </summary>
	Public Sub TrimAllItems()
		Dim i As Integer
		For i = 0 To Me.Count - 1
			' Trim with no arguments removes all white space, including tabs and line breaks,
			' whereas the delimited constructors trim only spaces. A Nothing item throws here.
			Me.Item(i) = Me.Item(i).Trim
		Next
	End Sub

	''' <summary>
	'''   Trims start spaces
	''' </summary>
	Public Sub TrimAllItemsStart()
		Dim i As Integer
		For i = 0 To Me.Count - 1
			Me.Item(i) = Me.Item(i).TrimStart()
		Next
	End Sub

	''' <summary>
	'''   Trims end spaces
	''' </summary>
	Public Sub TrimAllItemsEnd()
		Dim i As Integer
		For i = 0 To Me.Count - 1
			Me.Item(i) = Me.Item(i).TrimEnd()
		Next
	End Sub

#End Region

	''' <summary>
	'''   Clones the Strings as a new instance
	''' </summary>
	''' <remarks>
	'''   NOTE: The Strings objects will maintain default type
	'''   NOTE: if a user defined type is inherited then that Clone method must be overriden WITH - Shadows Function Clone as [UserTYpe] - to obtain appropriate return
	'''   NOTE: else - me.clone will need to be recast from Strings to a new instance of the derived type
	''' </remarks>
	Public Function Clone() As Strings
		Dim lCloneOfStrings As New Strings
		' Copies the item references into a plain Strings even when called on a derived type
		' through a Strings reference. This is the Clone that Compare uses.
		lCloneOfStrings.Add(Me)
		Return lCloneOfStrings
	End Function

	''' <summary>
	'''   Swaps the placement in the stringlist of two strings accessed by index number
	''' </summary>
	''' <param name="rintIndex1">Index number of the first item to be swapped</param>
	''' <param name="rintIndex2">Index number of the second item to be swapped</param>
	Public Sub Swap(ByVal rintIndex1 As Integer, ByVal rintIndex2 As Integer)
		Dim lstrTemp As String
		' Indexes outside 0 to Count - 1 throw from ArrayList. Equal indexes leave the list
		' unchanged.
		lstrTemp = Me.Item(rintIndex1)
		Me.Item(rintIndex1) = Me.Item(rintIndex2)
		Me.Item(rintIndex2) = lstrTemp
	End Sub

	Public Overloads Sub Insert(ByVal rintPos As Integer, ByVal rstrString As String)
		MyBase.Insert(rintPos, rstrString)
	End Sub

	Overloads Property Item(ByVal rintIndex As Integer) As String
		Get
			Return CType(MyBase.Item(rintIndex), String)
		End Get
		Set(ByVal Value As String)
			MyBase.Item(rintIndex) = Value
		End Set
	End Property

#Region " BATCHING SUPPORT "

	''' <summary>
	'''   Initializes the batch pointer - appropriate if the strings object is being populated or if a new purpose is being assigned to the strings
	''' </summary>
	''' <remarks>
	'''   NOTE: no reason to ever use this method if the strings object is to be read but not altered
	'''   NOTE: no reason to use this method on a newly instantiated strings object
	'''   NOTE: doesn't use are in danger (like i said, no reason to use the method, except to help a pig fly briefly towards the ground before gravity catches him)
	'''   NOTE: so... if you perform any strings object modification, and the next statement is a batching statement, then call this method
	'''   NOTE: batching will pick up with the next element after this object
	''' </remarks>
	Public Sub Batch_ResetPointer()
		mintBatchPointer = 0
	End Sub

	''' <summary>
	'''   Returns a range of items - Used while batching
	''' </summary>
	Public Function GetRange(ByVal rintStartPos As Integer, ByVal rintRangeSize As Integer) As Strings
		' the number of items you can actually get
		Dim lintRealRangeSize As Integer
		' create return var
		Dim lzStrings As New Strings
		' An out-of-range start or a negative size gives an empty list rather than an exception.
		' An empty list always returns here, since Count - 1 is -1.
		If rintStartPos > Me.Count - 1 Then Return lzStrings
		If rintStartPos < 0 Then Return lzStrings
		If rintRangeSize < 0 Then Return lzStrings
		' A size of 0 means everything from rintStartPos to the end.
		If rintRangeSize = 0 Then
			' then you want them all
			rintRangeSize = Me.Count
		End If
		' The range is clamped to the end. With Count 10, start 8 and size 5, 8 + 4 = 12 exceeds
		' 9, so 10 - 8 = 2 items (8 and 9) are returned.
		If rintStartPos + (rintRangeSize - 1) <= Me.Count - 1 Then
			' then all the items you want EXIST
			lintRealRangeSize = rintRangeSize
		Else
			' then some or all of the items you want DO NOT exist
			lintRealRangeSize = Me.Count - rintStartPos
		End If
		' The result is a separate Strings, not a view, so later changes to this list do not alter
		' it.
		lzStrings.Add(MyBase.GetRange(rintStartPos, lintRealRangeSize))
		Return lzStrings
	End Function

	''' <summary>
	'''   Returns true and obtains next batch, or returns false if there are no remaining batches
	''' </summary>
	Public Function Batch_GetNext(ByVal rintBatchSize As Integer, ByRef zNextBatch As Strings) As Boolean
		zNextBatch = Batch_GetNext(rintBatchSize)
		' An empty batch means the pointer is at the end or the size was negative. zNextBatch is
		' then an empty list, not Nothing.
		If zNextBatch.Count = 0 Then
			Return False
		Else
			Return True
		End If
	End Function

	''' <summary>
	'''   Use to batch items
	''' </summary>
	''' <returns>Returns the next batch, returns an empty stringlist if there are no remaining batches - use this with care, use the overload to return a boolean if you just need to check for next batch availability</returns>
	Public Function Batch_GetNext(ByVal rintBatchSize As Integer) As Strings
		Dim lzNextBatch As New Strings
		' A batch size of 0 returns all remaining items at once. A negative size returns an empty
		' batch.
		lzNextBatch.Add(GetRange(mintBatchPointer, rintBatchSize))
		' The pointer moves by the number actually returned, so 25 items in batches of 10 give 10,
		' 10, 5, then empty. It is a plain index: inserts or removes before it shift which items
		' come next, until Batch_ResetPointer sets it to 0.
		mintBatchPointer += lzNextBatch.Count
		Return lzNextBatch
	End Function

	Public ReadOnly Property BatchPointer() As Integer
		Get
			Return mintBatchPointer
		End Get
	End Property

#End Region

#Region " TOSTRING OVERLOADS "

	Public Overloads Overrides Function ToString() As String
		Return Me.ToStringDelim(",")
	End Function

	Public Function ToStringDelim(ByVal rstrDelimiter As String) As String
		If Me.Count = 0 Then Return ""
		Dim lstrbBuilder As New System.Text.StringBuilder
		Dim lstrItem As String
		For Each lstrItem In Me
			lstrbBuilder.Append(lstrItem & rstrDelimiter)
		Next
		' Every item is followed by the delimiter, and the last delimiter is cut off by its
		' length: {"a","b"} with "," becomes "a,b," and then "a,b". Items that are empty or
		' contain the delimiter do not round-trip through the delimited constructors, which split
		' such items and drop empty entries.
		lstrbBuilder.Remove(lstrbBuilder.Length - rstrDelimiter.Length, rstrDelimiter.Length)
		Return lstrbBuilder.ToString
	End Function

	Public Function ToStringCRLF() As String
		Return Me.ToStringDelim(vbCrLf)
	End Function

	Public Function ToStringCRLFTAB() As String
		' The leading tab indents the first line like the others: {"a","b"} gives tab, a, CRLF,
		' tab, b.
		Return vbTab & Me.ToStringDelim(vbCrLf & vbTab)
	End Function

#End Region

#Region "Non-Array Convertors"

	Public Function ToKeylist() As KeyList
		' make the keylist instance
		Dim lzKeys As New KeyList
		Dim lstring As String
		For Each lstring In Me
			' KeyList.Add drops empty items, so the result can be shorter than this list.
			lzKeys.Add(lstring.ToUpper)
		Next
		Return lzKeys
	End Function

#End Region

#Region " COMPARE FUNCTIONS "

	''' <summary>
	'''   Compares two stringlists
	''' </summary>
	''' <param name="rzCompareWithStrings">The Stringlist to compare this on against</param>
	''' <param name="rzAdditions">Must be passed as a new stringlist ojbect - Returns any objects that exist only in rzCompareWithStrings</param>
	''' <param name="rzDeletions">Must be passed as a new stringlist ojbect - Returns any objects that exist in this but not in rzCompareWithStrings</param>
	''' <param name="rzMatches">Must be passed as a new stringlist ojbect - Returns any objects that exist in both lists</param>
	''' <returns>
	'''   Returns true if they are identical - 
	'''   Note: if true then the additions and deletions parameters will be returned with no data, and the matched parameter will return all items
	''' </returns>
	Public Function Compare(ByVal rzCompareWithStrings As Strings, ByRef rzAdditions As Strings, ByRef rzDeletions As Strings, ByRef rzMatches As Strings) As Boolean
		' creates clones to work off of, for normal unsorted compares this will save expense, for sorted lists, code will have to be optimized at runtime
		Dim lzShadowL As New Strings
		Dim lzShadowR As New Strings
		' Working on copies leaves this list and rzCompareWithStrings unchanged while matched
		' items are removed. A Nothing rzCompareWithStrings throws here.
		lzShadowL = Me.Clone
		lzShadowR = rzCompareWithStrings.Clone
		Dim lzAdditions As New Strings
		Dim lzDeletions As New Strings
		Dim lzMatches As New Strings
		Dim lstring As String
		' Each occurrence in rzCompareWithStrings consumes one equal occurrence on the left, so
		' duplicates pair one-for-one: left {a,a} against right {a} gives matches {a} and
		' deletions {a}. Order is ignored, so {a,b} and {b,a} compare as identical. Matching is
		' case-sensitive.
		For Each lstring In rzCompareWithStrings
			If lzShadowL.Contains(lstring) Then
				lzShadowL.Remove(lstring)
				lzShadowR.Remove(lstring)
				lzMatches.Add(lstring)
			End If
		Next
		'lzShadowL is now only the deletions
		'lzShadowR is now only the additions
		rzAdditions = lzShadowR
		' The three ByRef results are replaced by new lists, not filled, so any list the caller
		' passed in stays as it was.
		rzDeletions = lzShadowL
		rzMatches = lzMatches
		If lzShadowL.Count = 0 And lzShadowR.Count = 0 Then
			Return True
		Else
			Return False
		End If
	End Function

#End Region

#Region " ResolveItems "

	Public Function ResolveItems(ByVal rzCache As Constants.CacheBase) As Strings
		Dim lzResolvedStrings As New Strings
		Dim lstring As String
		For Each lstring In Me
			lzResolvedStrings.Add(rzCache.ResolveObjectReferences("^" & lstring & "^"))
		Next
		Return lzResolvedStrings
	End Function

#End Region

	''' <summary>
	'''   Sort reverse
	''' </summary>
	''' <remarks>NOTE: Strings will sort the tostringlist or toarray return from strings.toarray in descending order</remarks>
	Public Sub SortDescending()
		' An ascending sort followed by a reverse, so Nothing items, which sort first, end up
		' last.
		Me.Sort()
		Me.Reverse()
	End Sub

End Class

#Region " KeyList OO "
'Adds Strongly Typed Capabilities
'Provides Expanded Functionality
'Always Stores Data Upcased
'Provides readonly access to inherited strings functionality
'   In cases where this is not appropriate is it adviseable to export
'			to strings and expose tostrings(as strnigs) rather than inheriting strings

<Serializable()> Public Class KeyListArrayList
	Inherits SerializableTypedArrayList

	Public Sub New()
		MyBase.New()
	End Sub

#Region " SERIALIZATION "

	Public Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
		MyBase.New(info, context)
	End Sub

	Public Sub New(ByRef rzSerializedObject As SerializedObject)
		MyBase.New(rzSerializedObject)
	End Sub

	Protected Overrides Sub NewMember(ByRef rzSerializedObject As SerializedObject)
		' Each member is rebuilt as a KeyList, so its keys come back upper-cased.
		Me.Add(New KeyList(rzSerializedObject))
	End Sub

#End Region

#Region " ADD MEMBERS "

	Public Sub Add(ByRef rzKeylist As KeyList)
		MyBase.Add(rzKeylist)
	End Sub

	Public Sub Add(ByRef rstrSingleItemKeylist As String)
		' The string is parsed as comma-separated, so "a,b" becomes one KeyList holding A and B,
		' and "" gives an empty KeyList.
		MyBase.Add(New KeyList(rstrSingleItemKeylist))
	End Sub

#End Region

#Region " STRONG INDEXER AND TOSTRING "

	Public ReadOnly Property Item(ByVal rintIndex As Integer) As KeyList
		Get
			Return CType(MyBase.Item(rintIndex), KeyList)
		End Get
	End Property

	Public Shadows Function ToString() As String
		Return Me.ToString(",", ",")
	End Function

	''' <summary>
	''' With the defaults, both delimiters are commas and the list boundaries vanish: [A,B] and [C]
	''' give "A,B,C".
	''' </summary>
	Public Shadows Function ToString(ByVal rstrKeyListDelimiter As String, ByVal rstrArrayDelimiter As String) As String
		Dim lzStrings As New Strings
		Dim lzKeyList As KeyList
		Dim lstr As String
		For Each lzKeyList In Me
			lstr = lzKeyList.ToStringDelim(rstrKeyListDelimiter)
			lzStrings.Add(lstr)
		Next
		Return lzStrings.ToStringDelim(rstrArrayDelimiter)
	End Function

#End Region ' STRONG INDEXER AND TOSTRING

End Class

''' <summary>
''' Keys added through Add, AddIfNotPresent, Insert and Item are upper-cased. Contains and
''' GetSubset_StartsWith compare text as given.
''' </summary>
<Serializable()> Public Class KeyList
	Inherits Strings


	Public Sub New()
		MyBase.New()
	End Sub

	Public Sub New(ByVal rstrCSV As String)
		' ToUpper runs before any check, so a Nothing argument throws.
		Me.New(rstrCSV.ToUpper, False)
	End Sub

	Public Sub New(ByVal rstrCSV As String, ByVal rblnTrimSpaces As Boolean)
		Me.New(rstrCSV, ","c, rblnTrimSpaces)
	End Sub

	Public Sub New(ByVal rstrDelimitedList As String, ByVal rchrDelimiter As Char, ByVal rblnTrimSpaces As Boolean)
		Me.New()
		Me.Add(rstrDelimitedList, rchrDelimiter, rblnTrimSpaces)
	End Sub

	Public Sub New(ByVal rzStrings As Strings)
		Me.New()
		Me.Add(rzStrings)
	End Sub

	''' <summary>
	''' Clones the KeyList as a new instance - NOTE: The KeyList objects will ALWAYS keep KeyList type
	''' </summary>
	Public Shadows Function Clone() As KeyList
		Dim lCloneOfKeyList As New KeyList
		lCloneOfKeyList.Add(Me)
		Return lCloneOfKeyList
	End Function

#Region " SERIALIZATION "

	Public Sub New(ByRef rzSerializedObject As SerializedObject)
		Dim lstring As String
		For Each lstring In rzSerializedObject.Values
			' Each value goes through Add, so empty values are not restored.
			Me.Add(lstring.ToUpper)
		Next
	End Sub

	Public Sub New(ByRef rzXMLSerializedObject As XMLSerializedObject)
		Dim lstring As String
		For Each lstring In rzXMLSerializedObject.GetValues()
			Me.Add(lstring.ToUpper)
		Next
	End Sub

	Public Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
		MyBase.New(info, context)
	End Sub

#End Region

#Region " ADD MEMBERS "

	Public Overloads Sub Add(ByRef rstrKey As String)
		' Empty and Nothing keys are both skipped, since VB compares Nothing as equal to "". Keys
		' are upper-cased but not de-duplicated.
		If rstrKey = "" Then Exit Sub
		MyBase.Add(rstrKey.ToUpper)
	End Sub

	Public Overloads Sub Add(ByRef rzKeys As KeyList)
		If rzKeys Is Nothing Then Exit Sub
		Dim lstring As String
		For Each lstring In rzKeys
			Me.Add(lstring)
		Next
	End Sub

	Public Overloads Sub Add(ByRef rzKeys As Strings)
		If rzKeys Is Nothing Then Exit Sub
		Dim lstring As String
		For Each lstring In rzKeys
			Me.Add(lstring)
		Next
	End Sub

	Public Overloads Sub Add(ByRef rzKeys As ArrayList)
		If rzKeys Is Nothing Then Exit Sub
		Dim lstring As String
		For Each lstring In rzKeys
			Me.Add(lstring)
		Next
	End Sub

	Public Overloads Sub Add(ByRef rstrKeys() As String)
		If rstrKeys Is Nothing Then Exit Sub
		Dim lstring As String
		For Each lstring In rstrKeys
			Me.Add(lstring)
		Next
	End Sub

	Public Overloads Sub Add(ByRef rstrDelimitedList As String, ByVal rchrDelimiter As Char, ByVal rblnTrimSpaces As Boolean)
		' uses new constructor
		Dim lzStrings As New Strings(rstrDelimitedList.Replace(rchrDelimiter, gcchrSeparator).ToUpper, gcchrSeparator, rblnTrimSpaces)
		' The text is split on gcchrSeparator after the delimiter has been mapped to it, so a
		' gcchrSeparator already in the text also separates keys. Each part then passes through Add,
		' which drops empty parts.
		Me.Add(lzStrings)
	End Sub

#End Region

#Region " ADDIFNOTPRESENT MEMBERS "

	Public Overloads Sub AddIfNotPresent(ByRef rstrKey As String)
		If rstrKey = "" Then Exit Sub
		' Upper-casing before the check makes this case-insensitive: with "ABC" stored, "abc" adds
		' nothing. Empty or Nothing keys are skipped.
		MyBase.AddIfNotPresent(rstrKey.ToUpper)
	End Sub

	Public Overloads Sub AddIfNotPresent(ByRef rzKeys As KeyList)
		If rzKeys Is Nothing Then Exit Sub
		Dim lstring As String
		For Each lstring In rzKeys
			Me.AddIfNotPresent(lstring)
		Next
	End Sub

	Public Overloads Sub AddIfNotPresent(ByRef rzKeys As Strings)
		If rzKeys Is Nothing Then Exit Sub
		Dim lstring As String
		For Each lstring In rzKeys
			Me.AddIfNotPresent(lstring)
		Next
	End Sub

	Public Overloads Sub AddIfNotPresent(ByRef rstrKeys() As String)
		If rstrKeys Is Nothing Then Exit Sub
		Dim lstring As String
		For Each lstring In rstrKeys
			Me.AddIfNotPresent(lstring)
		Next
	End Sub

	Public Overloads Sub AddIfNotPresent(ByRef rzKeys As ArrayList)
		If rzKeys Is Nothing Then Exit Sub
		Dim lstring As String
		For Each lstring In rzKeys
			Me.AddIfNotPresent(lstring)
		Next
	End Sub

	Public Overloads Sub AddIfNotPresent(ByRef rstrDelimitedList As String, ByVal rchrDelimiter As Char, ByVal rblnTrimSpaces As Boolean)
		' uses new constructor
		Dim lzStrings As New Strings(rstrDelimitedList.Replace(rchrDelimiter, gcchrSeparator).ToUpper, gcchrSeparator, rblnTrimSpaces)
		Me.AddIfNotPresent(lzStrings)
	End Sub

#End Region

#Region " RETURN MODIFIED SUBSETS OF THE KEYLIST "
	Public Overloads Function GetSubset_StartsWith(ByVal rstrStartsWith As String) As KeyList
		' Stored keys are upper-case but the prefix is not, so "AB" matches "ABC" and "ab" matches
		' nothing.
		Return MyBase.GetSubset_StartsWith(rstrStartsWith).ToKeylist
	End Function

	Overloads Function GetRange(ByVal rintStartPos As Integer, ByVal rintRangeSize As Integer) As KeyList
		Return MyBase.GetRange(rintStartPos, rintRangeSize).ToKeylist
	End Function

#End Region


#Region " CONTAINS MEMBERS "

	''' <summary>
	''' Matching is case-sensitive and the key is not upper-cased here, so keys must be passed in
	''' upper case; "abc" is not found in a list holding "ABC".
	''' </summary>
	Public Overloads Function Contains(ByRef rstrKey As String) As Boolean
		Return MyBase.Contains(rstrKey)
	End Function

	Public Overloads Function Contains(ByRef rzKeys As KeyList) As Boolean
		Return Me.Contains(rzKeys, Nothing)
	End Function

	''' <summary>
	''' Returns True as soon as any key of rzKeys is in this list, not only when all of them are.
	''' rstrDuplicateKey gets the first shared key in rzKeys order, or "" when there is none.
	''' Example: this {A,B} and rzKeys {C,B} give True and "B".
	''' </summary>
	Public Overloads Function Contains(ByRef rzKeys As KeyList, ByRef rstrDuplicateKey As String) As Boolean
		rstrDuplicateKey = ""
		Dim lstrKey As String
		For Each lstrKey In rzKeys
			If Me.Contains(lstrKey) Then
				rstrDuplicateKey = lstrKey
				Return True
			End If
		Next
		Return False
	End Function

#End Region

#Region " INSERT MEMBERS "

	Public Overloads Sub Insert(ByVal rintPos As Integer, ByVal rstrKey As String)
		' Unlike Add, an empty key is inserted here, and Nothing throws on ToUpper.
		MyBase.Insert(rintPos, rstrKey.ToUpper)
	End Sub

#End Region

#Region " STRONG INDEXER  "

	Public Overloads Property Item(ByVal rintIndex As Integer) As String
		Get
			Return MyBase.Item(rintIndex)
		End Get
		Set(ByVal Value As String)
			' The setter upper-cases the value but, unlike Add, accepts "".
			MyBase.Item(rintIndex) = Value.ToUpper
		End Set
	End Property

	Public Function ToStrings() As Strings
		' Returns this same object, not a copy. Add called through the result is Strings.Add, so
		' items added that way are neither upper-cased nor checked for empty.
		Return Me
	End Function

#End Region

#Region " STATIC COMPARE MEMBERS "

	Public Overloads Shared Function Compare(ByVal rzCompareWithKeyList1 As KeyList, ByVal rzCompareWithKeyList2 As KeyList, ByRef rzAdditions As KeyList, ByRef rzDeletions As KeyList, ByRef rzMatches As KeyList) As Boolean
		' Nothing on either side is treated as an empty list here, while the instance Compare
		' throws on Nothing.
		If rzCompareWithKeyList1 Is Nothing Then rzCompareWithKeyList1 = New KeyList
		If rzCompareWithKeyList2 Is Nothing Then rzCompareWithKeyList2 = New KeyList
		Return rzCompareWithKeyList1.Compare(rzCompareWithKeyList2, rzAdditions, rzDeletions, rzMatches)
	End Function

	Public Overloads Function Compare(ByVal rzCompareWithKeylist As KeyList, ByRef rzAdditions As KeyList, ByRef rzDeletions As KeyList, ByRef rzMatches As KeyList) As Boolean
		Dim lbln As Boolean
		' create return vars
		Dim lzAdditions As New Strings
		Dim lzDeletions As New Strings
		Dim lzMatches As New Strings
		' create comparison var for typecasting of rzCompareWithKeylist
		Dim lzComparisonKeylistCastedFromKeylistAsStrings As Strings
		' TYPECAST Me AND rzCompareWithKeylist AS STRINGS THEN CALL STRINGS.COMPARE TO LEVERAGE THE EXISTING LOGIC AND THEN TYPECAST RETURN VARS INTO KeyLists AND RETURN
		Dim lzThisKeylistCastedAsStrings As Strings = Me.ToStrings()
		lzComparisonKeylistCastedFromKeylistAsStrings = rzCompareWithKeylist.ToStrings()
		lbln = lzThisKeylistCastedAsStrings.Compare(lzComparisonKeylistCastedFromKeylistAsStrings, lzAdditions, lzDeletions, lzMatches)
		' The results are rebuilt as KeyLists, which upper-cases them and drops empty keys. The
		' return value comes from the Strings comparison made before that.
		rzAdditions = New KeyList(lzAdditions)
		rzDeletions = New KeyList(lzDeletions)
		rzMatches = New KeyList(lzMatches)
		Return lbln
	End Function

#End Region

End Class

#End Region
