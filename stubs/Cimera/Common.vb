' Stand-in for the host program's plug-in API (not the real client): lists, items, links and the
' small value classes that the plug-ins in src/ use. See README.md.
Namespace Cimera.Common

    ''' <summary>An ordered list of strings; New Strings("a,b") splits on commas.</summary>
    Public Class Strings
        Inherits List(Of String)

        Public Sub New()
        End Sub

        Public Sub New(ByVal commaList As String)
            If commaList <> "" Then AddRange(commaList.Split(","c))
        End Sub

        Public Sub AddIfNotPresent(ByVal value As String)
            If Not Contains(value) Then Add(value)
        End Sub

        Public Sub AddIfNotPresent(ByVal values As Strings)
            For Each value As String In values
                AddIfNotPresent(value)
            Next
        End Sub

        Public Function ToStringDelim(ByVal delimiter As String) As String
            Return String.Join(delimiter, ToArray())
        End Function

        Public Function ToStringCRLF() As String
            Return ToStringDelim(vbCrLf)
        End Function

        Public Overrides Function ToString() As String
            Return ToStringDelim(",")
        End Function
    End Class

    ''' <summary>A list of keys; New KeyList(key) holds that one key.</summary>
    Public Class KeyList
        Inherits Strings

        Public Sub New()
        End Sub

        Public Sub New(ByVal key As String)
            Add(key)
        End Sub
    End Class

    ''' <summary>The return code and message of a host call.</summary>
    Public Class ErrorInfo
        Public Property RC As Integer
        Public Property Message As String = ""

        Friend Function Fail(ByVal code As Integer, ByVal text As String) As Integer
            RC = code
            Message = text
            Return code
        End Function
    End Class

    Public Class Query
        Public Enum ge_QueryReturnCode
            OK = 0
            Warning = 4
        End Enum
    End Class

    Public Class User
    End Class

    Public Class MemberPrivileges
    End Class

    ''' <summary>Detail levels; the stand-in always loads whole items.</summary>
    <Flags()> Public Enum ge_CIDetail
        None = 0
        [Nothing] = 0
        Blank = 0
        eNoCIDetail = 0
        ciDetailID = 1
        Header = 2
        CIName = 4
        CINameAndCIDesc = 8
        Basic = 16
        Standard = 32
        Navigation = 64
        Links = 128
        AllFields = 256
        PotentialActions = 512
        RelatedObject = 1024
        CIObjectWithGeneralInfo = 2048
        CIObjectWithGeneralInfo_Many = 4096
        Load_CI_Details_Full = 8192
        Load_CI_Details_FK_Only = 16384
        ciDetailFull = 32768
        ciDetailSummary = 65536
        ciDetailCompound = 131072
        eDefaultDetail = 262144
        eUser1 = 524288
        eUser2 = 1048576
        eUser3 = 2097152
    End Enum

    Public Enum ge_CILinkDetail
        None = 0
    End Enum

    ''' <summary>Anything the host can refer to by id.</summary>
    Public Class CimeraObject
        Public Property ObjectID As String

        ''' <summary>A reference such as {CI:12}, which Cache.ResolveObjectReferences turns into a name.</summary>
        Public Overrides Function ToString() As String
            Return "{" & ObjectID & "}"
        End Function

        Public Function ToObjectSpec() As String
            Return ToString()
        End Function
    End Class

    Public Class LiveObject
        Inherits CimeraObject
    End Class

    ''' <summary>An item of the store; a stem is a plain CIObject.</summary>
    Public Class CIObject
        Inherits LiveObject

        Public Enum CIObjectType
            Live = 0
            LiveObject = 0
            eCILive = 0
            CustomerOrInternal = 0
            All_Snapshots = 0
            Projects = 0
            CIObjectTypeDataItem = 0
            NonVersionableCI = 1
            NonVersionable = 1
            eCINonVersionable = 1
            Versionable = 2
            VersionableCI = 2
            eCIStem = 3
        End Enum

        Friend Store As CimeraSession
        Public ReadOnly Property Fields As New FieldCollection

        Public ReadOnly Property LinkSets As LinkSetCollection
            Get
                Return New LinkSetCollection(Me)
            End Get
        End Property

        Public ReadOnly Property CIType As String
            Get
                Return Fields("FLD:O$CITYPE").Value
            End Get
        End Property

        Public ReadOnly Property CIObjID As String
            Get
                Return Fields("FLD:A$CIOBJID").Value
            End Get
        End Property

        Public ReadOnly Property CIName As String
            Get
                Return Fields("FLD:A$CINAME").Value
            End Get
        End Property

        Public ReadOnly Property CIStatus As String
            Get
                Return Fields("FLD:O$CISTATUS").Value
            End Get
        End Property

        Public ReadOnly Property CIOwner As String
            Get
                Return Fields("FLD:O$CIOWNER").Value
            End Get
        End Property

        Public Property CIDescription As String
            Get
                Return Fields("FLD:A$CIDESCRIPTION").Value
            End Get
            Set(ByVal value As String)
                Fields("FLD:A$CIDESCRIPTION").Value = value
            End Set
        End Property

        Friend Function Kind() As CIObjectType
            If TypeOf Me Is NonVersionableCI Then Return CIObjectType.NonVersionable
            If TypeOf Me Is CIVersion Then Return CIObjectType.Versionable
            Return CIObjectType.eCIStem
        End Function
    End Class

    Public Class NonVersionableCI
        Inherits CIObject
    End Class

    Public Class CIVersion
        Inherits CIObject
    End Class

    Public Class Field
        Public Property Value As String = ""
    End Class

    ''' <summary>An item's fields; keys match ignoring case.</summary>
    Public Class FieldCollection
        Private ReadOnly mFields As New Dictionary(Of String, Field)(StringComparer.OrdinalIgnoreCase)

        Default Public ReadOnly Property Item(ByVal key As String) As Field
            Get
                If Not mFields.ContainsKey(key) Then Throw New KeyNotFoundException("The item has no field " & key)
                Return mFields(key)
            End Get
        End Property

        Public Function Exists(ByVal key As String) As Boolean
            Return mFields.ContainsKey(key)
        End Function

        Friend Sub Define(ByVal key As String, Optional ByVal value As String = "")
            If Not mFields.ContainsKey(key) Then mFields(key) = New Field
            If value <> "" Then mFields(key).Value = value
        End Sub

        Friend Function Value(ByVal key As String) As String
            Return If(Exists(key), mFields(key).Value, "")
        End Function
    End Class

    Public Class CILink
        Public Property TargetObjectID As String
    End Class

    Public Class CILinkEntry
        Public Property CILink As CILink
    End Class

    Public Class LinkSet
        Public ReadOnly Property CILinks As New CimeraList(Of CILinkEntry)
    End Class

    ''' <summary>The links of one item, read live from the store. A key ends in :F (links from the
    ''' item), :R (links to it) or :N (either).</summary>
    Public Class LinkSetCollection
        Private ReadOnly mOwner As CIObject

        Friend Sub New(ByVal owner As CIObject)
            mOwner = owner
        End Sub

        Public Function GetLinkTargets(ByVal key As String) As KeyList
            Dim targets As New KeyList
            If mOwner.Store IsNot Nothing Then
                For Each target As String In mOwner.Store.LinkTargets(mOwner.ObjectID, key)
                    targets.Add(target)
                Next
            End If
            Return targets
        End Function

        Public Function Exists(ByVal key As String) As Boolean
            Return GetLinkTargets(key).Count > 0
        End Function

        Public Function Item(ByVal key As String) As LinkSet
            Dim links As New LinkSet
            For Each target As String In GetLinkTargets(key)
                links.CILinks.Add(New CILinkEntry With {.CILink = New CILink With {.TargetObjectID = target}})
            Next
            Return links
        End Function

        Public Function GetFirstLink(ByVal key As String) As CILink
            Dim links As LinkSet = Item(key)
            If links.CILinks.Count = 0 Then Return Nothing
            Return links.CILinks(1).CILink
        End Function
    End Class

    ''' <summary>A 1-based list, as the host's collections are.</summary>
    Public Class CimeraList(Of T)
        Implements IEnumerable(Of T)
        Protected ReadOnly mItems As New List(Of T)

        Default Public ReadOnly Property Item(ByVal index As Integer) As T
            Get
                Return mItems(index - 1)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return mItems.Count
            End Get
        End Property

        Public Sub Add(ByVal value As T)
            mItems.Add(value)
        End Sub

        Public Function GetEnumerator() As IEnumerator(Of T) Implements IEnumerable(Of T).GetEnumerator
            Return mItems.GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mItems.GetEnumerator()
        End Function
    End Class

    ''' <summary>The items the user selected.</summary>
    Public Class CimeraObjects
        Inherits CimeraList(Of CimeraObject)
    End Class

    Public Class LiveObjects
        Inherits CimeraList(Of LiveObject)

        Public Sub AddIfNotPresent(ByVal value As LiveObject)
            If Not mItems.Any(Function(o) o.ObjectID = value.ObjectID) Then Add(value)
        End Sub

        Public Function GetCIObject(ByVal index As Integer) As CIObject
            Return TryCast(Item(index), CIObject)
        End Function

        Public Function GetNonVersionableCI(ByVal index As Integer) As NonVersionableCI
            Return TryCast(Item(index), NonVersionableCI)
        End Function

        Public Function GetNonVersionableCI(ByVal id As String) As NonVersionableCI
            Return TryCast(Find(id), NonVersionableCI)
        End Function

        Public Function GetCIVersion(ByVal id As String) As CIVersion
            Return TryCast(Find(id), CIVersion)
        End Function

        Private Function Find(ByVal id As String) As LiveObject
            Return mItems.FirstOrDefault(Function(o) o.ObjectID = id)
        End Function
    End Class

    Public Class KeyedCollectionBase
        Public Enum ge_CollectionKeyType
            AlphaNumeric
        End Enum
    End Class

    ''' <summary>Items under text keys; For Each follows the key order after SortByKey.</summary>
    Public Class KeyedCollection
        Inherits KeyedCollectionBase
        Implements IEnumerable
        Private mEntries As New List(Of KeyValuePair(Of String, Object))

        Public Sub Add(ByVal value As Object, ByVal key As String)
            mEntries.Add(New KeyValuePair(Of String, Object)(key, value))
        End Sub

        Public Sub SortByKey(ByVal keyType As ge_CollectionKeyType, ByVal descending As Boolean)
            mEntries = mEntries.OrderBy(Function(e) e.Key, StringComparer.Ordinal).ToList()
            If descending Then mEntries.Reverse()
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mEntries.Select(Function(e) e.Value).GetEnumerator()
        End Function
    End Class

    Public Class CimeraDate
        Private ReadOnly mDate As Date

        Public Sub New(ByVal value As String)
            mDate = Date.ParseExact(value, "yyyy-MM-dd", Globalization.CultureInfo.InvariantCulture)
        End Sub

        Public Sub New(ByVal value As Date)
            mDate = value
        End Sub

        Public Overrides Function ToString() As String
            Return mDate.ToString("yyyy-MM-dd")
        End Function
    End Class

    Public Class ValidLink
        Public Enum eDirection
            FORWARD
            REVERSE
        End Enum
    End Class

    ''' <summary>The kind of item a link is being made to.</summary>
    Public Class ValidTypeCriteria
        Public Property CITypeID As String
        Public Property CIObjType As CIObject.CIObjectType
    End Class

    Public Enum PluginReturnStatus
        StandardCimeraFunctionality
        SuppressStandardCimeraFunctionality
        CancelStandardCimeraFunctionality
    End Enum

    ''' <summary>Files attached to an item; SerializeData gives the text the attachment field holds.</summary>
    Public Class FileAttachmentCollection
        Private ReadOnly mFiles As Strings

        Public Sub New(ByVal files As Strings)
            mFiles = files
        End Sub

        Public Function SerializeData() As String
            Return mFiles.ToStringDelim(";")
        End Function
    End Class

    Public Class CimeraMailMessage
        Public Property From As String
        Public Property [To] As String
        Public Property Subject As String
        Public Property Body As String
        Public Property BodyFormat As System.Web.Mail.MailFormat
    End Class

End Namespace
