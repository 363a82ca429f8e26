' Stand-in for the host program's plug-in API (not the real client): the session global, common
' functions, plug-in bases and the host's windows, as plain WinForms. See README.md.
Imports System.Text
Imports PropelSystems.Cimera.Common

Namespace Cimera.Controls

    Public Module CimeraGlobal
        ''' <summary>The session the host opened; the example program sets it.</summary>
        Public gzSession As CimeraSession
    End Module

    Public Module CimeraCommonFunctions
        Public Const RTN_SUCCESS As Integer = 0
        Public Const RTN_WARNING As Integer = 4
        Public Const PROC_SUCCESSFUL As Integer = 0
        Public Const PROC_CANCELLED As Integer = 4
        Public Const PROC_FAILURE As Integer = 12

        Public Enum eDateGroupingPeriod
            Quarter
            TriMonthly
            HalfYearly
        End Enum

        ''' <summary>Links id1 to id2 (FORWARD) or id2 to id1 (REVERSE); an existing link sets
        ''' exists and gives a warning.</summary>
        Public Function CreateLink(ByVal id1 As String, ByVal id2 As String, ByVal key As String, ByVal direction As ValidLink.eDirection, ByVal unused As Boolean, ByRef exists As Boolean, ByRef err As ErrorInfo) As Integer
            If err Is Nothing Then err = New ErrorInfo
            For Each id As String In {id1, id2}
                If gzSession.Cache.GetCimeraObject(id) Is Nothing Then Return err.Fail(8, "There is no item " & id)
            Next
            If direction = ValidLink.eDirection.REVERSE Then
                Dim swap As String = id1
                id1 = id2
                id2 = swap
            End If
            exists = Not gzSession.AddLink(id1, key, id2)
            If exists Then Return err.Fail(RTN_WARNING, "There is already a link from " & id1 & " to " & id2 & " by " & key)
            Return err.Fail(RTN_SUCCESS, "")
        End Function

        Public Function GetValueUnFormattedFromLiveObject(ByVal item As LiveObject, ByVal field As String) As String
            Return CType(item, CIObject).Fields.Value(field)
        End Function

        ''' <summary>A new file name in the named folder of the host's output folder.</summary>
        Public Function GetCimeraTempFileName(ByVal folder As String, ByVal prefix As String, ByVal extension As String) As String
            Return Path.Combine(Settings.OutputFolder(folder), prefix & "-" & Guid.NewGuid().ToString("N") & "." & extension)
        End Function
    End Module

    Public MustInherit Class CimeraPlugIn
        Public MustOverride Function GetDescription() As String

        ''' <summary>In admin mode, prints the related queries about to run.</summary>
        Public Sub IfDebugging_DiagnosticsPreQuery(ByVal adminMode As Boolean, ByVal related As RelatedQueryParametersCollection)
            If Not adminMode Then Exit Sub
            For Each entry As RelatedQueryParameters In related
                Console.WriteLine("Diagnostics: related query '{0}' from '{1}' by {2}", entry.Name, entry.FromName, entry.LinkKeys.ToString())
            Next
        End Sub

        ''' <summary>In admin mode, prints what the query found.</summary>
        Public Sub IfDebugging_DiagnosticsPostQuery(ByVal adminMode As Boolean, ByVal results As LiveObjects, ByVal related As RelatedQueryParametersCollection, ByVal pluginName As String, ByVal queryName As String, ByVal unused As Boolean)
            If Not adminMode Then Exit Sub
            Console.WriteLine("Diagnostics: {0} {1}: {2} base items", pluginName, queryName, If(results Is Nothing, 0, results.Count))
            For Each entry As RelatedQueryParameters In related
                Console.WriteLine("Diagnostics: related query '{0}' found {1}", entry.Name, entry.RelatedQueryResults.Count)
            Next
        End Sub
    End Class

    ''' <summary>A menu entry.</summary>
    Public MustInherit Class CylaTotandard
        Inherits CimeraPlugIn
        Public MustOverride Function ToolTipText() As String
        Public MustOverride ReadOnly Property Category As String
        Public MustOverride Function IsSupporting(ByVal rzUser As User, ByVal rzPrivileges As MemberPrivileges) As Boolean
        Public MustOverride Function Execute() As Integer
    End Class

    ''' <summary>An action on the selected items.</summary>
    Public MustInherit Class CimeraPlugInObjectAction
        Inherits CimeraPlugIn
        Public MustOverride Function IsSupporting(ByVal rzUser As User, ByVal rzPrivileges As MemberPrivileges, ByVal rzCimeraObjects As CimeraObjects) As Boolean
        Public MustOverride Function Execute(ByVal rzCimeraObjects As CimeraObjects) As Integer
    End Class

    Public MustInherit Class CimeraPlugInCustomAction
        Inherits CimeraPlugIn
        Public MustOverride Function Execute(ByVal rzCimeraObject As CimeraObject) As Integer
    End Class

    ''' <summary>Hands back the items related to one item.</summary>
    Public MustInherit Class CimeraPlugInRelatedItems
        Inherits CimeraPlugIn
        Public MustOverride Function IsSupporting(ByVal rzUser As User, ByVal rzPrivileges As MemberPrivileges, ByVal rzCIObject As CIObject) As Boolean
        Public MustOverride Function Execute(ByVal rzCIObject As CIObject, ByRef rzRelatedItems As LiveObjects) As Integer
    End Class

    ''' <summary>Hands back the items a new link from one item may go to.</summary>
    Public MustInherit Class CimeraPlugInValidLinkAddItemsListAllowed
        Inherits CimeraPlugIn
        Public MustOverride Function Execute(ByVal rzCIObject As CIObject, ByVal rzCriteria As ValidTypeCriteria, ByRef rzItems As LiveObjects) As PluginReturnStatus
    End Class

    Public Class CimeraPlugInError
        Public Shared Function CIP001(ByVal message As String, ByVal detail As String, ByVal rc As Integer, ByVal unused As Integer) As ErrorInfo
            Return New ErrorInfo With {.RC = rc, .Message = message & vbCrLf & detail}
        End Function
    End Class

    Public Class CimeraError
        Public Shared Function CIM001(ByVal ex As Exception) As ErrorInfo
            Return New ErrorInfo With {.RC = 8, .Message = ex.Message}
        End Function
    End Class

    Public Class CimeraForm
        Inherits Form
    End Class

    ''' <summary>Shows an error's code and message, and writes them to standard error.</summary>
    Public Class Form_ErrorDisplay
        Inherits CimeraForm

        Public Shared Sub Display(ByVal err As ErrorInfo)
            If err Is Nothing Then err = New ErrorInfo
            Dim text As String = "Return code " & err.RC & ": " & err.Message
            Console.Error.WriteLine(text)
            Dim form As New Form_ErrorDisplay With {.Text = "Error", .Width = 500, .Height = 200}
            form.Controls.Add(New TextBox With {.Name = "Message", .Multiline = True, .ReadOnly = True, .Dock = DockStyle.Fill, .Text = text})
            form.Show()
        End Sub
    End Class

    ''' <summary>Writes a whole HTML page to a file, or to a new one in the output folder.</summary>
    Public Class HTMLReport
        Public Property Title As String = ""
        Public Property ReportBody As String = ""

        Public Function Report(ByVal file As String, ByRef err As ErrorInfo) As Integer
            If err Is Nothing Then err = New ErrorInfo
            If file = "" Then file = GetCimeraTempFileName("Reports", "Report", "htm")
            Dim page As New StringBuilder
            page.Append("<HTML><HEAD><TITLE>").Append(Title).Append("</TITLE></HEAD><BODY><H1>").Append(Title).Append("</H1>")
            page.Append(ReportBody).Append("</BODY></HTML>")
            IO.File.WriteAllText(file, page.ToString())
            Console.WriteLine("Report written to " & file)
            Return err.Fail(0, "")
        End Function
    End Class

    ''' <summary>A window with a grid of rows.</summary>
    Public Class Form_Grid
        Inherits CimeraForm

        Public Shared Sub Display(ByVal data As DataTable, ByVal title As String, ByVal name As String)
            Open(data, title, name, title)
        End Sub

        Public Shared Sub Display(ByVal data As GridClasses.GridDataTable, ByVal name As String)
            Open(data.ToDataTable(), data.GridDefinition.Title, name, data.GridDefinition.FormTitle)
        End Sub

        Private Shared Sub Open(ByVal data As DataTable, ByVal title As String, ByVal name As String, ByVal formTitle As String)
            Dim form As New Form_Grid With {.Text = formTitle, .Name = name, .Width = 900, .Height = 500}
            Dim grid As New DataGridView With {.Name = "Grid", .Dock = DockStyle.Fill, .DataSource = data, .ReadOnly = True, .AllowUserToAddRows = False}
            grid.DefaultCellStyle.WrapMode = DataGridViewTriState.True
            form.Controls.Add(grid)
            form.Controls.Add(New Label With {.Name = "Title", .Dock = DockStyle.Top, .Text = title, .UseMnemonic = False})
            form.Show()
            grid.AutoResizeColumns()
            grid.AutoResizeRows()
        End Sub
    End Class

    ''' <summary>A window listing items by their display names.</summary>
    Public Class Form_CIList
        Inherits CimeraForm

        Public Shared Sub Display(ByVal ids As Strings, ByVal title As String)
            Dim list As New ListBox With {.Name = "List", .Dock = DockStyle.Fill}
            For Each id As String In ids
                list.Items.Add(gzSession.Cache.ToString(id))
            Next
            Dim form As New Form_CIList With {.Text = title, .Width = 500, .Height = 400}
            form.Controls.Add(list)
            form.Show()
        End Sub
    End Class

    ''' <summary>A modal window listing the items that meet both conditions; the chosen ones come
    ''' back, none after Cancel.</summary>
    Public Class Form_CISelect
        Inherits CimeraForm

        Public Enum DisplayMode
            Multi
        End Enum

        Public Enum eSelectType
            STEM
        End Enum

        Public Enum eListType
            Browse
        End Enum

        Public Shared Sub DisplayModal(ByVal mode As DisplayMode, ByVal selectType As eSelectType, ByVal listType As eListType, ByVal condition1 As QueryBlock, ByVal condition2 As QueryBlock, ByVal typeId As String, ByVal unused1 As Object, ByVal unused2 As String, ByVal prompt As String, ByVal unused3 As String, ByVal name As String, ByVal unused4 As Boolean, ByRef selected As LiveObjects, ByVal unused5 As Object)
            Dim found As LiveObjects = Nothing
            gzSession.Query(New CIQuery(CIObject.CIObjectType.Live, ge_CIDetail.None, , , New QueryAND(condition1, condition2)), found, Nothing)
            Dim list As New ListBox With {.Name = "List", .Dock = DockStyle.Fill, .DisplayMember = "Text", .SelectionMode = SelectionMode.MultiExtended}
            For Each item As CIObject In found
                list.Items.Add(New With {Key .Text = gzSession.Cache.ToString(item.ObjectID), Key .Item = item})
            Next
            Dim ok As New Button With {.Name = "OK", .Text = "OK", .DialogResult = DialogResult.OK, .Dock = DockStyle.Bottom}
            Dim cancel As New Button With {.Name = "Cancel", .Text = "Cancel", .DialogResult = DialogResult.Cancel, .Dock = DockStyle.Bottom}
            Using form As New Form_CISelect With {.Text = prompt, .Name = name, .AcceptButton = ok, .CancelButton = cancel, .Width = 500, .Height = 400}
                form.Controls.AddRange(New Control() {list, ok, cancel})
                selected = New LiveObjects
                If form.ShowDialog() = DialogResult.OK Then
                    For Each chosen As Object In list.SelectedItems
                        selected.Add(chosen.Item)
                    Next
                End If
            End Using
        End Sub
    End Class

    ''' <summary>A progress window whose Cancel button sets ProcessInterrupted.</summary>
    Public Class Form_Progress
        Inherits CimeraForm
        Private ReadOnly mMessage As New Label With {.Dock = DockStyle.Top}
        Private ReadOnly mBar As New ProgressBar With {.Dock = DockStyle.Top}
        Private ReadOnly mCancel As New Button With {.Name = "Cancel", .Text = "Cancel", .Dock = DockStyle.Bottom}
        Public Property ProcessInterrupted As Boolean

        Public Sub New()
            Controls.AddRange(New Control() {mCancel, mBar, mMessage})
            Height = 140
            CancelButton = mCancel
            AddHandler mCancel.Click, Sub() ProcessInterrupted = True
        End Sub

        Public Sub Initialise(ByVal message As String, ByVal title As String, ByVal cancelAllowed As Boolean, ByVal position As FormStartPosition)
            mMessage.Text = message
            Text = title
            mCancel.Enabled = cancelAllowed
            StartPosition = position
            Show()
        End Sub

        Public Sub DisplayProgress(ByVal percent As Double)
            mBar.Value = CInt(Math.Max(0, Math.Min(100, percent)))
        End Sub
    End Class

End Namespace

Namespace Cimera.UI
    Public Enum FunctionReturn
        eOK = 0
        ePlugin_Fail = 8
    End Enum
End Namespace
