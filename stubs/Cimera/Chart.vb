' Stand-in for the host program's chart control (not the real client): it runs the query and
' counts the items by the labels the data file defines, into DataTable_Base, shown as a plain
' table under the title. Drawing the chart is a renderer's work and is not rebuilt. See README.md.
Imports PropelSystems.Cimera.Common

Namespace Cimera.Controls

    Public Class ChartConfigure
        Public Enum eChartType
            Bar
            Bars
            Bar_Stacked
            Pie_Percent
            Area_Percent
            Lines
        End Enum

        Public Enum eColorModel_ModelStyle
            Custom
        End Enum

        Public Property TitleTop As String = ""
        Public Property TitleTop_Height As Integer
        Public Property ChartType As eChartType
        Public Property Legend_SpanPercentage As Integer
        Public Property ColorModel_ModelStyle As eColorModel_ModelStyle
        Public Property ColorModel_CustomPalette As Color()
        Public Property Axis_BarOrColumn_DataValue_AfterItem As Boolean
    End Class

    Public Class ChartControl
        Inherits UserControl
        Private ReadOnly mTitle As New Label With {.Dock = DockStyle.Top, .UseMnemonic = False}
        Private ReadOnly mTable As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .RowHeadersVisible = False, .AllowUserToAddRows = False}
        Private mFixedLabel As String
        Private mFixedValues As String()

        Public ReadOnly Property ChartConfig As New ChartConfigure
        Public Property CIQuery As CIQuery
        Public Property LiveObjects As LiveObjects
        Public Property DataTable_Base As DataTable
        Public Property GroupBy_Field1 As String = ""
        Public Property GroupBy_Field2 As String = ""
        Public Property DateGroupingPeriod As CimeraCommonFunctions.eDateGroupingPeriod
        Public Property Options_Visible As Boolean = True

        Public Sub New()
            Controls.AddRange(New Control() {mTable, mTitle})
        End Sub

        ''' <summary>Fixes the values of the label, and their order, that the chart counts by.</summary>
        Public Sub GroupBy_Field1Values_Set(ByVal label As String, ByVal values As String(), ByVal onlyThese As Boolean)
            mFixedLabel = label
            mFixedValues = values
        End Sub

        ''' <summary>Runs the query and counts its items by GroupBy_Field1, split by GroupBy_Field2
        ''' when that is set; the labels given here replace them.</summary>
        Public Sub LoadData_Query(ByVal query As CIQuery, Optional ByVal label1 As String = Nothing, Optional ByVal label2 As String = Nothing)
            If label1 IsNot Nothing Then
                GroupBy_Field1 = label1
                GroupBy_Field2 = If(label2, "")
            End If
            CIQuery = query
            Dim err As ErrorInfo = Nothing
            If gzSession.Query(query, LiveObjects, err) > RTN_WARNING Then Throw New InvalidOperationException(err.Message)

            Dim counts As New Dictionary(Of String, Dictionary(Of String, Integer))
            Dim columns As New SortedSet(Of String)(StringComparer.Ordinal)
            For Each item As CIObject In LiveObjects
                For Each value1 As String In Values(GroupBy_Field1, item)
                    If Not counts.ContainsKey(value1) Then counts(value1) = New Dictionary(Of String, Integer)
                    For Each value2 As String In If(GroupBy_Field2 = "", {"Count"}, Values(GroupBy_Field2, item))
                        columns.Add(value2)
                        counts(value1)(value2) = If(counts(value1).ContainsKey(value2), counts(value1)(value2), 0) + 1
                    Next
                Next
            Next

            DataTable_Base = New DataTable
            DataTable_Base.Columns.Add(GroupBy_Field1)
            If GroupBy_Field2 = "" Then columns.Add("Count")
            For Each column As String In columns
                DataTable_Base.Columns.Add(column, GetType(Integer))
            Next
            Dim rows As IEnumerable(Of String) = counts.Keys.OrderBy(Function(k) k, StringComparer.Ordinal)
            If mFixedLabel = GroupBy_Field1 AndAlso mFixedValues IsNot Nothing Then rows = mFixedValues
            For Each value1 As String In rows
                Dim row As DataRow = DataTable_Base.Rows.Add(value1)
                For Each column As String In columns
                    row(column) = If(counts.ContainsKey(value1) AndAlso counts(value1).ContainsKey(column), counts(value1)(column), 0)
                Next
            Next
            mTitle.Text = ChartConfig.TitleTop
            mTable.DataSource = DataTable_Base
        End Sub

        ''' <summary>The values an item has under a label: a link's targets by name, a date by
        ''' quarter or half-year, a field by its display name.</summary>
        Private Function Values(ByVal label As String, ByVal item As CIObject) As IEnumerable(Of String)
            If Not gzSession.Labels.ContainsKey(label) Then Throw New ArgumentException("The data file defines no chart label '" & label & "'")
            Dim key As String = gzSession.Labels(label)
            Dim value As String = item.Fields.Value(key)
            Dim found As New List(Of String)
            If key.StartsWith("VLK:", StringComparison.OrdinalIgnoreCase) Then
                found.AddRange(gzSession.LinkTargets(item.ObjectID, key).Select(Function(id) gzSession.Cache.ToString(id)))
            ElseIf gzSession.DateLabels.Contains(label) AndAlso value <> "" Then
                Dim day As Date = Date.Parse(value, Globalization.CultureInfo.InvariantCulture)
                If DateGroupingPeriod = CimeraCommonFunctions.eDateGroupingPeriod.HalfYearly Then
                    found.Add(day.Year & " H" & ((day.Month - 1) \ 6 + 1))
                Else
                    found.Add(day.Year & " Q" & ((day.Month - 1) \ 3 + 1))
                End If
            ElseIf value <> "" Then
                found.Add(gzSession.Cache.ToString(value))
            End If
            If found.Count = 0 Then found.Add("(none)")
            Return found
        End Function
    End Class

End Namespace
