' Stand-in for the host program's plug-in API (not the real client): the query classes, evaluated
' by CimeraSession against its in-memory store. See README.md.
Namespace Cimera.Common

    ''' <summary>A condition on one row: an item's fields, or a link seen from one end.</summary>
    Public MustInherit Class QueryBlock
        Friend MustOverride Function Matches(ByVal row As Func(Of String, String), ByVal store As CimeraSession) As Boolean
    End Class

    Public Class QueryCondition
        Inherits QueryBlock

        ''' <summary>The spellings of one operation share one value.</summary>
        Public Enum QueryOperator
            None = 0
            Equal = 1
            [Equals] = 1
            qEqual = 1
            EqualTo = 1
            eIsEqualTo = 1
            [In] = 2
            IsInList = 2
            qInList = 2
            BelongsToList = 2
            eInTheList = 2
            ContainsAtLeastOneOf = 2
            qoIncludes = 2
            IsNotInList = 3
            qNotInList = 3
            NOTINCLUSIVE = 3
            GreaterOrEqual = 4
            LessThan = 5
        End Enum

        Private ReadOnly mField As String
        Private ReadOnly mOperator As QueryOperator
        Private ReadOnly mValues As New Strings

        ''' <summary>With QueryOperator.None the condition holds for the items at the other end of
        ''' the links that this link query selects.</summary>
        Public Property SubQuery As CILinkQuery

        Public Sub New(ByVal field As String, ByVal op As QueryOperator)
            mField = field
            mOperator = op
        End Sub

        Public Sub New(ByVal field As String, ByVal op As QueryOperator, ByVal value As String)
            Me.New(field, op)
            mValues.Add(value)
        End Sub

        Public Sub New(ByVal field As String, ByVal op As QueryOperator, ByVal values As Strings)
            Me.New(field, op)
            mValues.AddRange(values)
        End Sub

        Public Sub AddValue(ByVal value As String)
            mValues.Add(value)
        End Sub

        Friend Overrides Function Matches(ByVal row As Func(Of String, String), ByVal store As CimeraSession) As Boolean
            Dim value As String = row(mField)
            Select Case mOperator
                Case QueryOperator.Equal, QueryOperator.In
                    Return mValues.Any(Function(v) String.Equals(v, value, StringComparison.OrdinalIgnoreCase))
                Case QueryOperator.IsNotInList
                    Return Not mValues.Any(Function(v) String.Equals(v, value, StringComparison.OrdinalIgnoreCase))
                Case QueryOperator.GreaterOrEqual
                    Return String.CompareOrdinal(value, mValues(0)) >= 0
                Case QueryOperator.LessThan
                    Return String.CompareOrdinal(value, mValues(0)) < 0
                Case Else
                    Return SubQuery IsNot Nothing AndAlso store.LinkRows(SubQuery).Any(Function(r) r("FLD:A$OTHERID") = value)
            End Select
        End Function
    End Class

    Public Class QueryAND
        Inherits QueryBlock
        Private ReadOnly mBlocks As QueryBlock()

        Public Sub New(ByVal ParamArray blocks() As QueryBlock)
            mBlocks = blocks
        End Sub

        Friend Overrides Function Matches(ByVal row As Func(Of String, String), ByVal store As CimeraSession) As Boolean
            Return mBlocks.All(Function(b) b.Matches(row, store))
        End Function
    End Class

    ''' <summary>Selects the items of one kind (see CIObject.CIObjectType) that meet the block.</summary>
    Public Class CIQuery
        Friend ReadOnly ObjectType As CIObject.CIObjectType
        Friend ReadOnly Block As QueryBlock

        Public Sub New(ByVal objectType As CIObject.CIObjectType, ByVal detail As ge_CIDetail, Optional ByVal detail2 As ge_CIDetail = ge_CIDetail.None, Optional ByVal detail3 As ge_CIDetail = ge_CIDetail.None, Optional ByVal block As QueryBlock = Nothing)
            Me.ObjectType = objectType
            Me.Block = block
        End Sub
    End Class

    ''' <summary>Selects links, each seen from both ends as rows with FLD:A$OLKObj1ID,
    ''' FLD:A$OLKVLKID and FLD:A$OLKDir.</summary>
    Public Class CILinkQuery
        Friend ReadOnly Block As QueryBlock

        Public Sub New(ByVal detail As ge_CILinkDetail, ByVal block As QueryBlock)
            Me.Block = block
        End Sub
    End Class

    ''' <summary>One step of a related query: from the base items (fromName "") or from the
    ''' results of the entry fromName, follow the link keys and keep the targets whose type is
    ''' listed (when a list is given).</summary>
    Public Class RelatedQueryParameters
        Public ReadOnly Property Name As String
        Friend ReadOnly FromName As String
        Friend ReadOnly ObjectType As CIObject.CIObjectType
        Friend ReadOnly LinkKeys As KeyList
        Friend ReadOnly TypeKeys As KeyList
        Public Property IsIntermediary_DoNotReturnResults As Boolean
        Public Property BaseQueryResultsAreIntermediary_DoNotReturnResults As Boolean
        Public Property RelatedQueryResults As New LiveObjects

        Public Sub New(ByVal name As String, ByVal fromName As String, ByVal objectType As CIObject.CIObjectType, ByVal detail1 As ge_CIDetail, ByVal detail2 As ge_CIDetail, ByVal detail3 As ge_CIDetail, ByVal linkKeys As KeyList, ByVal typeKeys As KeyList, ByVal unused As Object)
            Me.Name = name
            Me.FromName = fromName
            Me.ObjectType = objectType
            Me.LinkKeys = linkKeys
            Me.TypeKeys = typeKeys
        End Sub
    End Class

    Public Class RelatedQueryParametersCollection
        Inherits CimeraList(Of RelatedQueryParameters)

        Default Public Overloads ReadOnly Property Item(ByVal name As String) As RelatedQueryParameters
            Get
                Return mItems.First(Function(p) p.Name = name)
            End Get
        End Property

        Public Function GetAllRelatedQueryResults() As LiveObjects
            Dim all As New LiveObjects
            For Each entry As RelatedQueryParameters In mItems
                If entry.IsIntermediary_DoNotReturnResults Then Continue For
                For Each found As LiveObject In entry.RelatedQueryResults
                    all.AddIfNotPresent(found)
                Next
            Next
            Return all
        End Function
    End Class

End Namespace
