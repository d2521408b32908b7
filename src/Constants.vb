''' <summary>
''' Holds the shared constants and one nested class for the program. The three control characters
''' ChrW(1) to ChrW(3) act as field delimiters, and Form_CompareLists uses gcchrSeparator to join
''' and re-split list items. Paired integer and string sentinels mark values that are inherited or
''' default. Bracketed marker strings and a name prefix are kept alongside them. Most of the
''' remaining constants are string keys that begin with a category tag such as "TYP:", "FLD:",
''' "VLK:", "LNK:" or "STA:", followed by "$". Each "FLD:" key has a single letter (A, O or I)
''' before that "$".
''' </summary>
Public Module Constants

#Region " Constants "


#Region " Field Separators "

    Public Const gcintFieldHeight As Integer = 1
    Public Const gcintFieldWidth As Integer = 30

    ''' <summary>
    ''' These are non-printing control characters, so typed list text is unlikely to contain them
    ''' and they can mark field boundaries without clashing with user content.
    ''' </summary>
    Public Const gcchrStartField As Char = Microsoft.VisualBasic.ChrW(1)
    Public Const gcchrEndField As Char = Microsoft.VisualBasic.ChrW(2)
    Public Const gcchrSeparator As Char = Microsoft.VisualBasic.ChrW(3)

#End Region


#Region " Logic Flags "

    ''' <summary>
    ''' Each sentinel has an integer form and a string form: -1 pairs with "#I", and -2 pairs with
    ''' "#D". Only the inherited case has a separate display string, which is the visible word
    ''' "Inherit".
    ''' </summary>
    Public Const gcintInherited As Integer = -1
    Public Const gcstrInherited As String = "#I"
    Public Const gcstrInheritedDisplay As String = "Inherit"

    Public Const gcintDefault As Integer = -2
    Public Const gcstrDefault As String = "#D"

    ''' <summary>
    ''' The square brackets set these markers apart from ordinary field text. The three markers
    ''' differ only in the name inside the brackets.
    ''' </summary>
    Public Const gcstrOVERRIDES_PARENTFIELDRULE As String = "[OVERRIDES_PARENTFIELDRULE]"
    Public Const gcstrOVERRIDES_PARENTFORMSECTION As String = "[OVERRIDES_PARENTFORMSECTION]"
    Public Const gcstrOVERRIDES_HOSTFORMSECTION As String = "[OVERRIDES_HOSTFORMSECTION]"

#End Region

#Region " Autogeneration "
    ''' <summary>
    ''' This is a fixed prefix that ends in an underscore, so a name can be appended directly after
    ''' it.
    ''' </summary>
    Public Const gcstrNAKAutoGenPrefix As String = "#NAMEPREFIX_"
#End Region

#Region " CoreFields "
    ''' <summary>
    ''' Keys in this region are full literal strings, category tag included. Code that compares
    ''' against them must therefore use the whole string, not just the part after "$".
    ''' </summary>
    Public Const gcstr_TYP_ROOT As String = "TYP:$ROOT"

    Public Const gcstr_TYP_NONVER As String = "TYP:$NONVER"
    Public Const gcstr_TYP_VER As String = "TYP:$VER"

    Public Const gcstr_TYP_CISERIAL As String = "TYP:$CISERIAL"
    Public Const gcstr_TYP_CIVARIANT As String = "TYP:$CIVARIANT"

    Public Const gcstr_FLD_CINAME As String = "FLD:A$CINAME"
    Public Const gcstr_FLD_CIDESCRIPTION As String = "FLD:A$CIDESCRIPTION"
    Public Const gcstr_FLD_CIOWNER As String = "FLD:O$CIOWNER"
    Public Const gcstr_FLD_CIOBJID As String = "FLD:A$CIOBJID"
    Public Const gcstr_FLD_CIUID As String = "FLD:A$CIUID"
    Public Const gcstr_FLD_CITYPE As String = "FLD:O$CITYPE"
    Public Const gcstr_FLD_CIBUCKET As String = "FLD:O$CIBUCKET"
    Public Const gcstr_FLD_CIUPDATED As String = "FLD:A$CIUPDATED"
    Public Const gcstr_FLD_CICREATED As String = "FLD:A$CICREATED"

    Public Const gcstr_FLD_CIVERSIONNAME As String = "FLD:A$CIVERSIONNAME"
    Public Const gcstr_FLD_CIVERSIONDESCRIPTION As String = "FLD:A$CIVERSIONDESCRIPTION"
    Public Const gcstr_FLD_CIVCIID As String = "FLD:A$CIVCIID"
    Public Const gcstr_FLD_CIVERSIONUPDATED As String = "FLD:A$CIVERSIONUPDATED"
    Public Const gcstr_FLD_CIVERSIONCREATED As String = "FLD:A$CIVERSIONCREATED"
    Public Const gcstr_FLD_CIASSIGNEE As String = "FLD:O$CIASSIGNEE"
    Public Const gcstr_FLD_CISTATUS As String = "FLD:O$CISTATUS"

    Public Const gcstr_VLK_HISTORY As String = "VLK:$HISTORY"
    Public Const gcstr_LNK_HISTORY As String = "LNK:$HISTORY"
    Public Const gcstr_LNK_ROOT As String = "LNK:$ROOT"
    Public Const gcstr_STA_EXISTS As String = "STA:$EXISTS"
#End Region

#Region " CoreLinks "
    ''' <summary>
    ''' These link keys use the same "FLD:A$" form as the core field keys above.
    ''' </summary>
    Public Const gcstr_FLD_OLKObj1ID As String = "FLD:A$OLKObj1ID"
    Public Const gcstr_FLD_OLKObj2ID As String = "FLD:A$OLKObj2ID"
    Public Const gcstr_FLD_OLKVLKID As String = "FLD:A$OLKVLKID"
    Public Const gcstr_FLD_OLKDir As String = "FLD:A$OLKDir"
#End Region

#Region " CoreAuditing "
    Public Const gcstr_FLD_ACVID As String = "FLD:A$ACVID"
    Public Const gcstr_FLD_ACVDATETIME As String = "FLD:A$ACVDATETIME"
    Public Const gcstr_FLD_ACVUSER As String = "FLD:A$ACVUSER"
    Public Const gcstr_FLD_ACVSESSION As String = "FLD:A$ACVSESSION"

    Public Const gcstr_FLD_ACVTYPE As String = "FLD:I$ACVTYPE"
    Public Const gcstr_FLD_ACVOBJECTID As String = "FLD:A$ACVOBJECTID"
    Public Const gcstr_FLD_ACVOBJECTSPEC As String = "FLD:A$ACVOBJECTSPEC"
    Public Const gcstr_FLD_ACVREASONTEXT As String = "FLD:A$ACVREASONTEXT"

#End Region

#End Region


#Region " Class CacheBase "

    Public Class CacheBase


#Region " Members "

#End Region

#Region " Constructors "

#End Region

#Region " Methods "

        Public Function ResolveObjectReferences(ByVal rstrText As String) As String

        End Function

#End Region


    End Class

#End Region
End Module
