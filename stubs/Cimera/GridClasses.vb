' Stand-in for the host program's grid classes (not the real client): a grid definition and its
' rows, which Form_Grid shows as a plain DataTable. See README.md.
Imports PropelSystems.Cimera.Common
Imports PropelSystems.Cimera.Controls

Namespace Cimera.Controls.GridClasses

    Public Enum ePerformAutoSizeType
        UseAllDisplayedRowsIncludingFixed
    End Enum

    Public Class GridColumn
        Public Property Key As String
        Public Property Header As String
    End Class

    ''' <summary>The columns in display order; a column is known by its key and optional type.</summary>
    Public Class GridColumns
        Inherits CimeraList(Of GridColumn)

        Public Function AddColumn(ByVal key As String, ByVal header As String) As GridColumn
            Return AddColumn(key, "", header)
        End Function

        Public Function AddColumn(ByVal key As String, ByVal type As String, ByVal header As String) As GridColumn
            Dim column As New GridColumn With {.Key = key & "|" & type, .Header = header}
            Add(column)
            Return column
        End Function
    End Class

    Public Class GridDefinition
        Public Property Title As String = ""
        Public Property FormTitle As String = ""
        Public Property RowSizingAutoMaxLines As Integer
        Public Property WhichRowsAreUsedWhenAutoResizingColumnWidths As ePerformAutoSizeType
        Public ReadOnly Property GridColumns As New GridColumns
    End Class

    Public Class GridDataRow
        Friend ReadOnly Cells As New Dictionary(Of String, String)

        Public Sub AddCell_ItemLookup(ByVal key As String, ByVal text As String, ByVal ids As String)
            AddCell_ItemLookup(key, "", text, ids)
        End Sub

        Public Sub AddCell_ItemLookup(ByVal key As String, ByVal type As String, ByVal text As String, ByVal ids As String)
            Cells(key & "|" & type) = text
        End Sub

        ''' <summary>The field's display text: an id (status, user, item) shows as its name.</summary>
        Public Sub AddCell_FromLiveObject(ByVal key As String, ByVal item As LiveObject)
            Cells(key & "|") = gzSession.Cache.ToString(GetValueUnFormattedFromLiveObject(item, key))
        End Sub
    End Class

    Public Class GridDataTable
        Inherits CimeraList(Of GridDataRow)
        Public ReadOnly Property GridDefinition As GridDefinition

        Public Sub New(ByVal definition As GridDefinition)
            GridDefinition = definition
        End Sub

        Public Overloads Function Add() As GridDataRow
            Dim row As New GridDataRow
            Add(row)
            Return row
        End Function

        ''' <summary>The rows as a table with the definition's columns, in its order.</summary>
        Friend Function ToDataTable() As DataTable
            Dim table As New DataTable
            For Each column As GridColumn In GridDefinition.GridColumns
                table.Columns.Add(column.Header)
            Next
            For Each row As GridDataRow In Me
                table.Rows.Add(GridDefinition.GridColumns.Select(Function(c) If(row.Cells.ContainsKey(c.Key), row.Cells(c.Key), "")).ToArray())
            Next
            Return table
        End Function
    End Class

End Namespace
