Imports System.Runtime.Serialization.Formatters.Binary

''' <summary>
''' Checks that StringCollection, KeyList, Strings and KeyListArrayList read back what they wrote in
''' the text, XML and binary serialized forms, and how their keys behave after reading.
''' </summary>
Public Class SerializationTests

    ''' <summary>
    ''' Two values keyed Alpha and beta, added as value first and key second. The second value holds
    ''' the characters &lt;, &amp; and &gt;, so each form must escape them and then restore them.
    ''' </summary>
    Private Shared Function Pairs() As StringCollection
        Pairs = New StringCollection
        Pairs.Add("first value", "Alpha")
        Pairs.Add("second <&> value", "beta")
    End Function

    <Fact>
    Public Sub TextFormReadsBackWhatItWrites()
        Dim lzPairs As New StringCollection(New SerializedObject(Pairs.SerializeObject.ToString))
        Assert.Equal(2, lzPairs.Count)
        ' Keys are matched without regard to case: 'BETA' finds the value added under 'beta'.
        Assert.Equal("second <&> value", lzPairs("BETA"))
        ' KeyValue counts from 1, so index 1 is the first pair, keyed Alpha.
        Assert.Equal("Alpha", lzPairs.KeyValue(1).Key)

        Dim lzKeys As New KeyList(New SerializedObject(New KeyList("a,b,c").SerializeObject.ToString))
        ' KeyList upper-cases its keys, so 'a,b,c' reads back as 'A,B,C'.
        Assert.Equal("A,B,C", lzKeys.ToString)
        Dim lzWritten As SerializedObject = New Strings(New String() {"x", "", "y"}).SerializeObject
        Assert.Equal("Strings", lzWritten.ClassName)
        ' The empty middle entry survives the text form, so three entries come back, not two.
        Assert.Equal("x,,y", New Strings(New SerializedObject(lzWritten.ToString)).ToString)
        ' A SerializedData built from loose values and read back from its text gives a Strings in
        ' the same order.
        Assert.Equal("x,y", New Strings(New SerializedData(New SerializedData("x", "y").ToString)).ToString)
        ' A class name with no serialized body is rejected with exactly System.Exception, because
        ' Assert.Throws does not accept derived types.
        Assert.Throws(Of Exception)(Function() New SerializedObject("Strings"))
    End Sub

    <Fact>
    Public Sub XmlFormReadsBackWhatItWrites()
        Dim lzPairs As New StringCollection(New XMLSerializedObject(WeltavelXMLSerializer.GetXMLFormattedString(Pairs)))
        Assert.Equal("first value", lzPairs("alpha"))
        ' Integer index 2 gives the second value, so positions count from 1 in the XML form too.
        Assert.Equal("second <&> value", lzPairs(2))

        Dim lzStrings As New Strings(New XMLSerializedObject(WeltavelXMLSerializer.GetXMLFormattedString(New Strings("p,q"))))
        Assert.Equal("p,q", lzStrings.ToString)
        Dim lzMissing As New XMLSerializedObject(WeltavelXMLSerializer.GetXMLFormattedString(New Strings("p")))
        ' GetValue without a default throws XMLKeyNotFoundException for a missing key; with a
        ' default, it returns the default instead.
        Assert.Throws(Of XMLKeyNotFoundException)(Function() lzMissing.GetValue("Value9"))
        Assert.Equal("none", lzMissing.GetValue("Value9", "none"))
        ' An element that holds only the class name reads as an empty collection, not an error.
        Assert.Equal(0, New StringCollection(New XMLSerializedObject("<SO ClassName=""StringCollection"" />")).Count)
    End Sub

    <Fact>
    Public Sub BinaryFormReadsBackWhatItWrites()
        Dim lzLists As New KeyListArrayList
        lzLists.Add("a,b")
        lzLists.Add(New KeyList("c"))
        Dim lzBack As KeyListArrayList = CType(RoundTrip(lzLists), KeyListArrayList)
        ' The first separator joins the keys within a list and the second joins the lists. Both
        ' the list added from a string and the one added as a KeyList come back upper-cased.
        Assert.Equal("A,B;C", lzBack.ToString(",", ";"))
        Assert.Equal("X,Y", CType(RoundTrip(New KeyList("x,y")), KeyList).ToString)
        Assert.Equal("1,2", CType(RoundTrip(New Strings("1,2")), Strings).ToString)
    End Sub

    Private Shared Function RoundTrip(ByVal roObject As Object) As Object
        Using lzStream As New MemoryStream
            Dim lzFormatter As New BinaryFormatter
            lzFormatter.Serialize(lzStream, roObject)
            ' The stream is rewound before reading; otherwise Deserialize would start at the end
            ' of what was just written.
            lzStream.Position = 0
            Return lzFormatter.Deserialize(lzStream)
        End Using
    End Function

End Class

''' <summary>
''' Checks KeyedCollection lookup, duplicate keys and ordering, and the one-for-one matching done by
''' Strings.Compare and KeyList.Compare.
''' </summary>
Public Class ListTests

    <Fact>
    Public Sub KeyedCollectionKeysIgnoreCaseAndSortNumerically()
        Dim lzItems As New KeyedCollection
        lzItems.Add("ten", "item10")
        lzItems.Add("two", "Item2")
        ' Adding under 'ITEM2' fails because 'Item2' already exists and keys ignore case.
        Assert.Throws(Of KeyAlreadyExistsException)(Sub() lzItems.Add("again", "ITEM2"))
        Assert.Equal("two", lzItems("item2"))
        lzItems.SortByKey()
        ' The sort is numeric: item2 comes before item10, where a plain text sort would put
        ' 'ITEM10' first. The key reads back upper-cased.
        Assert.Equal("ITEM2", lzItems.Key(1))
        lzItems.MoveToEnd("item2")
        ' After item2 is moved to the end, it sits at index 2, so indexes count from 1.
        Assert.Equal("two", lzItems(2))
        Assert.Throws(Of KeyNotFoundException)(Sub() lzItems.Remove("item3"))
    End Sub

    <Fact>
    Public Sub CompareMatchesDuplicatesOneForOne()
        Dim lzAdded As Strings, lzRemoved As Strings, lzMatched As Strings
        ' Compare returns False when the lists differ. Worked example: 'a,a,b' against 'a,c' pairs
        ' one a with the single a, which leaves a and b removed and c added.
        Assert.False(New Strings("a,a,b").Compare(New Strings("a,c"), lzAdded, lzRemoved, lzMatched))
        Assert.Equal("c", lzAdded.ToString)
        Assert.Equal("a,b", lzRemoved.ToString)
        Assert.Equal("a", lzMatched.ToString)
        Dim lzKeysAdded, lzKeysRemoved, lzKeysMatched As KeyList
        ' KeyList compare ignores case and order, so 'x,y' against 'Y,X' matches in full and
        ' returns True. The matched keys follow the second list's order.
        Assert.True(KeyList.Compare(New KeyList("x,y"), New KeyList("Y,X"), lzKeysAdded, lzKeysRemoved, lzKeysMatched))
        Assert.Equal("Y,X", lzKeysMatched.ToString)
    End Sub

End Class
