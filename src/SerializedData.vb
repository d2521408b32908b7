''' <summary>
''' Turns a list of strings into one marker-delimited string and back: each value is wrapped in a
''' start and an end marker character, and marker pairs nested inside a value stay part of it.
''' SerializedData holds a plain list. SerializedObject keeps its first field for a class name, its
''' second for another SerializedObject's string (read back by recursion), and its values after
''' that. Both parse with the same character state machine: state 0 is outside a field, 1 is the top
''' level of a field, and each nested open marker adds one. Each no-argument constructor creates the
''' value collection, so the other constructors call it first.
''' </summary>
Public Class SerializedData
    Private mzValues As Strings

#Region "Construction"
    Public Sub New()

        mzValues = New Strings

    End Sub

    Public Sub New(ByVal ParamArray rstrValues() As String)

        Me.New()

        ' With no arguments the list stays empty, and ToString then gives an empty string.
        For Each lstrValue As String In rstrValues
            mzValues.Add(lstrValue)
        Next lstrValue

    End Sub

    Public Sub New(ByVal rstrSerializedString As String, _
                        ByVal rchrStartField As Char, _
                        ByVal rchrEndField As Char)

        Me.New()

        Dim lchrValues() As Char
        Dim lintState As Integer
        Dim lstrbValue As System.Text.StringBuilder
        Dim lchrC As Char

        lchrValues = rstrSerializedString.ToCharArray
        lintState = 0
        ' An empty string gives no values, and a field still open when the string ends is not
        ' added.
        lstrbValue = New System.Text.StringBuilder

        ' Example with '{' and '}': "{a{b}c} {d}" enters state 1, goes to 2 at the inner '{',
        ' returns to 1 at its '}', and closes at the next '}', giving "a{b}c" and then "d".
        For Each lchrC In lchrValues
            Select Case lintState
                Case 0
                    ' We're not in a Field
                    If lchrC = rchrStartField Then
                        ' Ignore it but indicate we're in a field
                        lintState = 1
                    Else
                        ' Only spaces may sit between fields; any other character there, tab or
                        ' line break included, throws.
                        If Not lchrC = " "c Then
                            Throw New Exception("CIME03S StreamParser::DeSerializeObject - Badly formed serialized data found")
                        End If
                    End If

                Case 1
                    ' We're in a "Level 1 Field"
                    If lchrC = rchrEndField Then
                        ' Only an end marker at state 1 closes a field; the builder is renewed so
                        ' the next field starts empty.
                        mzValues.Add(lstrbValue.ToString)
                        lstrbValue = New System.Text.StringBuilder
                        lintState = 0
                    Else
                        lstrbValue.Append(lchrC)
                        ' The nested open marker is kept in the value, so a string serialized
                        ' inside a value comes back whole.
                        If lchrC = rchrStartField Then
                            lintState = 2
                        End If
                    End If
                Case Else
                    ' We're in a Field but nested more than one level
                    lstrbValue.Append(lchrC)
                    If lchrC = rchrStartField Then
                        lintState += 1
                    ElseIf lchrC = rchrEndField Then
                        ' Back at 1, the next end marker closes the top-level field.
                        lintState -= 1
                    End If
            End Select
        Next lchrC

    End Sub

    ''' <summary>
    ''' Uses the same gcchrStartField/gcchrEndField defaults as ToString(), so the two round-trip.
    ''' </summary>
    Public Sub New(ByVal rstrSerializedString As String)

        Me.New(rstrSerializedString, gcchrStartField, gcchrEndField)

    End Sub

#End Region

#Region "String Conversion"
    ''' <summary>
    ''' Values are written as they are. Example: values "a" and "b" give gcchrStartField, a,
    ''' gcchrEndField, gcchrStartField, b, gcchrEndField. A value that holds balanced marker pairs
    ''' still reads back as one field.
    ''' </summary>
    Public Overloads Function ToString(ByVal rchrStartField As Char, _
                                        ByVal rchrEndField As Char) As String

        Dim lstrbSerializedString As New System.Text.StringBuilder
        Dim lstrValue As String

        For Each lstrValue In mzValues
            lstrbSerializedString.Append(rchrStartField)
            ' The value is appended unescaped; an end marker in it with no earlier matching start
            ' marker would close the field at that point when read back.
            lstrbSerializedString.Append(lstrValue)
            lstrbSerializedString.Append(rchrEndField)
        Next lstrValue

        Return lstrbSerializedString.ToString

    End Function

    Public Overrides Function ToString() As String

        Return Me.ToString(gcchrStartField, gcchrEndField)

    End Function

#End Region

#Region "Properties"
    Public ReadOnly Property Values() As Strings
        Get
            Return mzValues
        End Get
    End Property
#End Region

End Class

Public Class SerializedObject

    Private mstrClassName As String
    Private mzSerializedBaseClass As SerializedObject
    Private mzValues As Strings

#Region "Construction"
    ''' <summary>
    ''' Private, so outside code must give either a class name or a serialized string; the public
    ''' constructors call it to create mzValues.
    ''' </summary>
    Private Sub New()

        mzValues = New Strings

    End Sub

    Public Sub New(ByVal rstrClassName As String, _
                    ByRef rzSerializedBaseClass As SerializedObject, _
                    ByVal ParamArray rstrValues() As String)

        Me.New()

        mstrClassName = rstrClassName
        ' Nothing here means no base, and ToString then writes an empty second field.
        mzSerializedBaseClass = rzSerializedBaseClass

        For Each lstrValue As String In rstrValues
            mzValues.Add(lstrValue)
        Next lstrValue

    End Sub

    ''' <summary>
    ''' Same state machine as SerializedData with fixed gcchrStartField/gcchrEndField.
    ''' lintFieldLevel counts top-level fields to route them into class name, base, then values.
    ''' </summary>
    Public Sub New(ByVal rstrSerializedString As String)

        Me.New()

        Dim lchrValues() As Char
        Dim lintState As Integer
        Dim lintFieldLevel As Integer
        Dim lstrbValue As System.Text.StringBuilder
        Dim lchrC As Char

        lchrValues = rstrSerializedString.ToCharArray
        lintState = 0
        ' Starts at 1 so the first closed top-level field becomes the class name. A string with
        ' one field leaves the base Nothing and no values; with no fields the class name stays
        ' Nothing.
        lintFieldLevel = 1
        lstrbValue = New System.Text.StringBuilder

        For Each lchrC In lchrValues
            Select Case lintState
                Case 0
                    ' We're not in a Field
                    If lchrC = gcchrStartField Then
                        ' Ignore it but indicate we're in a field
                        lintState = 1
                    Else
                        If Not lchrC = " "c Then
                            Throw New Exception("CIME03S StreamParser::DeSerializeObject - Badly formed serialized data found")
                        End If
                    End If

                Case 1
                    ' We're in a "Level 1 Field"
                    If lchrC = gcchrEndField Then
                        ' Field Count (2nd Level)
                        ' -----------
                        ' 1              - Class Name
                        ' 2              - Serialized Base Class (If any)
                        ' 3 - Ubound(...)- The Values

                        Select Case lintFieldLevel
                            ' Example: fields holding "Child", "", "x" and "y" set the class name
                            ' to Child, leave no base, and add the values x and y.
                            Case 1
                                mstrClassName = lstrbValue.ToString
                                lintFieldLevel += 1
                            Case 2
                                ' An empty second field means no base, which matches what ToString
                                ' writes when mzSerializedBaseClass is Nothing, so that case reads
                                ' back as Nothing.
                                If lstrbValue.Length > 0 Then
                                    ' The field still holds the base's own markers, kept while
                                    ' nested, so the recursive parse sees a complete serialized
                                    ' object; a chain of bases recurses once per level.
                                    mzSerializedBaseClass = New SerializedObject(lstrbValue.ToString)
                                End If
                                lintFieldLevel += 1
                            ' lintFieldLevel stops rising at 3, so every later field is a value.
                            Case Else
                                mzValues.Add(lstrbValue.ToString)
                        End Select

                        lstrbValue = New System.Text.StringBuilder
                        lintState = 0
                    Else
                        lstrbValue.Append(lchrC)
                        If lchrC = gcchrStartField Then
                            lintState = 2
                        End If
                    End If
                Case Else
                    ' We're in a Field but nested more than one level
                    lstrbValue.Append(lchrC)
                    If lchrC = gcchrStartField Then
                        lintState += 1
                    ElseIf lchrC = gcchrEndField Then
                        lintState -= 1
                    End If
            End Select
        Next lchrC

    End Sub
#End Region

#Region "String Conversion"
    Public Overrides Function ToString() As String

        Dim lstrbSerializedString As New System.Text.StringBuilder
        Dim lstrValue As String
        Dim lstrBaseClass As String

        ' A missing base still takes an empty field, so the values always start at the third field
        ' where the parser expects them.
        lstrBaseClass = ""
        If Not mzSerializedBaseClass Is Nothing Then
            lstrBaseClass = mzSerializedBaseClass.ToString
        End If

        ' Field Count (2nd Level)
        ' -----------
        ' 1              - Class Name
        ' 2              - Serialized Base Class (If any)
        ' 3 - Ubound(...)- The Values

        lstrbSerializedString.Append(gcchrStartField & mstrClassName & gcchrEndField & gcchrStartField & lstrBaseClass & gcchrEndField)
        For Each lstrValue In mzValues
            lstrbSerializedString.Append(gcchrStartField)
            lstrbSerializedString.Append(lstrValue)
            lstrbSerializedString.Append(gcchrEndField)
        Next lstrValue

        Return lstrbSerializedString.ToString

    End Function
#End Region

#Region "Properties"
    Public ReadOnly Property ClassName() As String
        Get
            Return mstrClassName
        End Get
    End Property

    ''' <summary>
    ''' Nothing when the object was read with an empty second field or was made without a base.
    ''' </summary>
    Public ReadOnly Property SerializedBaseClass() As SerializedObject
        Get
            Return mzSerializedBaseClass
        End Get
    End Property

    Public ReadOnly Property Values() As Strings
        Get
            Return mzValues
        End Get
    End Property
#End Region

End Class
