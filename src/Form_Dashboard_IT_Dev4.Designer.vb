Partial Public Class Form_Dashboard_IT_Dev4
  Inherits PropelSystems.Cimera.Controls.CimeraForm

  'Form overrides dispose to clean up the component list.
  Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
    If disposing Then
      If Not (components Is Nothing) Then
        components.Dispose()
      End If
    End If
    MyBase.Dispose(disposing)
  End Sub

  'Required by the Windows Form Designer
  Private components As System.ComponentModel.IContainer

  Friend WithEvents ChartPR_Created_Line As PropelSystems.Cimera.Controls.ChartControl
  Friend WithEvents ChartPR_CreatedStatus_Line As PropelSystems.Cimera.Controls.ChartControl
  'NOTE: The following procedure is required by the Windows Form Designer
  'It can be modified using the Windows Form Designer.  
  'Do not modify it using the code editor.
  <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Form_Dashboard_IT_Dev4))
    Me.ChartPR_Created_Line = New PropelSystems.Cimera.Controls.ChartControl
    Me.ChartPR_CreatedStatus_Line = New PropelSystems.Cimera.Controls.ChartControl
    Me.SuspendLayout()
    '
    'ChartPR_Created_Line
    '
    Me.ChartPR_Created_Line.CIQuery = Nothing
    Me.ChartPR_Created_Line.DataTable_Base = Nothing
    Me.ChartPR_Created_Line.DateGroupingPeriod = PropelSystems.Cimera.Controls.CimeraCommonFunctions.eDateGroupingPeriod.TriMonthly
    Me.ChartPR_Created_Line.Dock = System.Windows.Forms.DockStyle.Top
    Me.ChartPR_Created_Line.GroupBy_Field1 = ""
    Me.ChartPR_Created_Line.GroupBy_Field2 = ""
    Me.ChartPR_Created_Line.LiveObjects = Nothing
    Me.ChartPR_Created_Line.Location = New System.Drawing.Point(0, 0)
    Me.ChartPR_Created_Line.Name = "ChartPR_Created_Line"
    Me.ChartPR_Created_Line.Options_Visible = True
    Me.ChartPR_Created_Line.Size = New System.Drawing.Size(904, 232)
    Me.ChartPR_Created_Line.TabIndex = 1
    '
    'ChartPR_CreatedStatus_Line
    '
    Me.ChartPR_CreatedStatus_Line.CIQuery = Nothing
    Me.ChartPR_CreatedStatus_Line.DataTable_Base = Nothing
    Me.ChartPR_CreatedStatus_Line.DateGroupingPeriod = PropelSystems.Cimera.Controls.CimeraCommonFunctions.eDateGroupingPeriod.TriMonthly
    Me.ChartPR_CreatedStatus_Line.Dock = System.Windows.Forms.DockStyle.Fill
    Me.ChartPR_CreatedStatus_Line.GroupBy_Field1 = ""
    Me.ChartPR_CreatedStatus_Line.GroupBy_Field2 = ""
    Me.ChartPR_CreatedStatus_Line.LiveObjects = Nothing
    Me.ChartPR_CreatedStatus_Line.Location = New System.Drawing.Point(0, 232)
    Me.ChartPR_CreatedStatus_Line.Name = "ChartPR_CreatedStatus_Line"
    Me.ChartPR_CreatedStatus_Line.Options_Visible = True
    Me.ChartPR_CreatedStatus_Line.Size = New System.Drawing.Size(904, 246)
    Me.ChartPR_CreatedStatus_Line.TabIndex = 4
    '
    'Form_Dashboard_IT_Dev4
    '
    Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
    Me.ClientSize = New System.Drawing.Size(904, 478)
    Me.Controls.Add(Me.ChartPR_CreatedStatus_Line)
    Me.Controls.Add(Me.ChartPR_Created_Line)
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.Name = "Form_Dashboard_IT_Dev4"
    Me.Text = "Problems Raised"
    Me.ResumeLayout(False)

  End Sub

End Class
