Partial Public Class Form_Dashboard_IT_Dev3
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

  Friend WithEvents ChartProjects_RAG As PropelSystems.Cimera.Controls.ChartControl
  Friend WithEvents ChartProjects_RAG_Status As PropelSystems.Cimera.Controls.ChartControl
  Friend WithEvents ChartRisks_Project As PropelSystems.Cimera.Controls.ChartControl
  Friend WithEvents ChartSR_Owner As PropelSystems.Cimera.Controls.ChartControl
  'NOTE: The following procedure is required by the Windows Form Designer
  'It can be modified using the Windows Form Designer.  
  'Do not modify it using the code editor.
  <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Form_Dashboard_IT_Dev3))
    Me.ChartProjects_RAG = New PropelSystems.Cimera.Controls.ChartControl
    Me.ChartProjects_RAG_Status = New PropelSystems.Cimera.Controls.ChartControl
    Me.ChartRisks_Project = New PropelSystems.Cimera.Controls.ChartControl
    Me.ChartSR_Owner = New PropelSystems.Cimera.Controls.ChartControl
    Me.SuspendLayout()
    '
    'ChartProjects_RAG
    '
    Me.ChartProjects_RAG.CIQuery = Nothing
    Me.ChartProjects_RAG.DataTable_Base = Nothing
    Me.ChartProjects_RAG.DateGroupingPeriod = PropelSystems.Cimera.Controls.CimeraCommonFunctions.eDateGroupingPeriod.TriMonthly
    Me.ChartProjects_RAG.GroupBy_Field1 = ""
    Me.ChartProjects_RAG.GroupBy_Field2 = ""
    Me.ChartProjects_RAG.LiveObjects = Nothing
    Me.ChartProjects_RAG.Location = New System.Drawing.Point(16, 0)
    Me.ChartProjects_RAG.Name = "ChartProjects_RAG"
    Me.ChartProjects_RAG.Options_Visible = True
    Me.ChartProjects_RAG.Size = New System.Drawing.Size(328, 232)
    Me.ChartProjects_RAG.TabIndex = 1
    '
    'ChartProjects_RAG_Status
    '
    Me.ChartProjects_RAG_Status.CIQuery = Nothing
    Me.ChartProjects_RAG_Status.DataTable_Base = Nothing
    Me.ChartProjects_RAG_Status.DateGroupingPeriod = PropelSystems.Cimera.Controls.CimeraCommonFunctions.eDateGroupingPeriod.TriMonthly
    Me.ChartProjects_RAG_Status.GroupBy_Field1 = ""
    Me.ChartProjects_RAG_Status.GroupBy_Field2 = ""
    Me.ChartProjects_RAG_Status.LiveObjects = Nothing
    Me.ChartProjects_RAG_Status.Location = New System.Drawing.Point(368, 0)
    Me.ChartProjects_RAG_Status.Name = "ChartProjects_RAG_Status"
    Me.ChartProjects_RAG_Status.Options_Visible = True
    Me.ChartProjects_RAG_Status.Size = New System.Drawing.Size(528, 232)
    Me.ChartProjects_RAG_Status.TabIndex = 2
    '
    'ChartRisks_Project
    '
    Me.ChartRisks_Project.CIQuery = Nothing
    Me.ChartRisks_Project.DataTable_Base = Nothing
    Me.ChartRisks_Project.DateGroupingPeriod = PropelSystems.Cimera.Controls.CimeraCommonFunctions.eDateGroupingPeriod.TriMonthly
    Me.ChartRisks_Project.GroupBy_Field1 = ""
    Me.ChartRisks_Project.GroupBy_Field2 = ""
    Me.ChartRisks_Project.LiveObjects = Nothing
    Me.ChartRisks_Project.Location = New System.Drawing.Point(16, 256)
    Me.ChartRisks_Project.Name = "ChartRisks_Project"
    Me.ChartRisks_Project.Options_Visible = True
    Me.ChartRisks_Project.Size = New System.Drawing.Size(536, 208)
    Me.ChartRisks_Project.TabIndex = 3
    '
    'ChartSR_Owner
    '
    Me.ChartSR_Owner.CIQuery = Nothing
    Me.ChartSR_Owner.DataTable_Base = Nothing
    Me.ChartSR_Owner.DateGroupingPeriod = PropelSystems.Cimera.Controls.CimeraCommonFunctions.eDateGroupingPeriod.TriMonthly
    Me.ChartSR_Owner.GroupBy_Field1 = ""
    Me.ChartSR_Owner.GroupBy_Field2 = ""
    Me.ChartSR_Owner.LiveObjects = Nothing
    Me.ChartSR_Owner.Location = New System.Drawing.Point(568, 248)
    Me.ChartSR_Owner.Name = "ChartSR_Owner"
    Me.ChartSR_Owner.Options_Visible = True
    Me.ChartSR_Owner.Size = New System.Drawing.Size(328, 224)
    Me.ChartSR_Owner.TabIndex = 4
    '
    'Form_Dashboard_IT_Dev3
    '
    Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
    Me.ClientSize = New System.Drawing.Size(904, 478)
    Me.Controls.Add(Me.ChartSR_Owner)
    Me.Controls.Add(Me.ChartRisks_Project)
    Me.Controls.Add(Me.ChartProjects_RAG_Status)
    Me.Controls.Add(Me.ChartProjects_RAG)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.MaximizeBox = False
    Me.Name = "Form_Dashboard_IT_Dev3"
    Me.Text = "Project Dashboard"
    Me.ResumeLayout(False)

  End Sub

End Class
