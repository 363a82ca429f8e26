Partial Class Form_Dashboard_IT_Dev2
    Inherits PropelSystems.Cimera.Controls.CimeraForm

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents Chart_PR_Status As PropelSystems.Cimera.Controls.ChartControl
    Friend WithEvents Chart_ERsPRs_Status As PropelSystems.Cimera.Controls.ChartControl
    Friend WithEvents Chart_PR2 As PropelSystems.Cimera.Controls.ChartControl
    Friend WithEvents Chart_ERsPRs_Owner As PropelSystems.Cimera.Controls.ChartControl

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Form_Dashboard_IT_Dev2))
        Me.Chart_PR_Status = New PropelSystems.Cimera.Controls.ChartControl
        Me.Chart_ERsPRs_Owner = New PropelSystems.Cimera.Controls.ChartControl
        Me.Chart_ERsPRs_Status = New PropelSystems.Cimera.Controls.ChartControl
        Me.Chart_PR2 = New PropelSystems.Cimera.Controls.ChartControl
        Me.SuspendLayout()
        '
        'Chart_PR_Status
        '
        Me.Chart_PR_Status.CIQuery = Nothing
        Me.Chart_PR_Status.DataTable_Base = Nothing
        Me.Chart_PR_Status.DateGroupingPeriod = PropelSystems.Cimera.Controls.CimeraCommonFunctions.eDateGroupingPeriod.Quarter
        Me.Chart_PR_Status.GroupBy_Field1 = ""
        Me.Chart_PR_Status.GroupBy_Field2 = ""
        Me.Chart_PR_Status.LiveObjects = Nothing
        Me.Chart_PR_Status.Location = New System.Drawing.Point(624, 0)
        Me.Chart_PR_Status.Name = "Chart_PR_Status"
        Me.Chart_PR_Status.Options_Visible = True
        Me.Chart_PR_Status.Size = New System.Drawing.Size(256, 224)
        Me.Chart_PR_Status.TabIndex = 4
        '
        'Chart_ERsPRs_Owner
        '
        Me.Chart_ERsPRs_Owner.CIQuery = Nothing
        Me.Chart_ERsPRs_Owner.DataTable_Base = Nothing
        Me.Chart_ERsPRs_Owner.DateGroupingPeriod = PropelSystems.Cimera.Controls.CimeraCommonFunctions.eDateGroupingPeriod.Quarter
        Me.Chart_ERsPRs_Owner.GroupBy_Field1 = ""
        Me.Chart_ERsPRs_Owner.GroupBy_Field2 = ""
        Me.Chart_ERsPRs_Owner.LiveObjects = Nothing
        Me.Chart_ERsPRs_Owner.Location = New System.Drawing.Point(296, 0)
        Me.Chart_ERsPRs_Owner.Name = "Chart_ERsPRs_Owner"
        Me.Chart_ERsPRs_Owner.Options_Visible = True
        Me.Chart_ERsPRs_Owner.Size = New System.Drawing.Size(320, 224)
        Me.Chart_ERsPRs_Owner.TabIndex = 7
        '
        'Chart_ERsPRs_Status
        '
        Me.Chart_ERsPRs_Status.CIQuery = Nothing
        Me.Chart_ERsPRs_Status.DataTable_Base = Nothing
        Me.Chart_ERsPRs_Status.DateGroupingPeriod = PropelSystems.Cimera.Controls.CimeraCommonFunctions.eDateGroupingPeriod.Quarter
        Me.Chart_ERsPRs_Status.GroupBy_Field1 = ""
        Me.Chart_ERsPRs_Status.GroupBy_Field2 = ""
        Me.Chart_ERsPRs_Status.LiveObjects = Nothing
        Me.Chart_ERsPRs_Status.Location = New System.Drawing.Point(0, 0)
        Me.Chart_ERsPRs_Status.Name = "Chart_ERsPRs_Status"
        Me.Chart_ERsPRs_Status.Options_Visible = True
        Me.Chart_ERsPRs_Status.Size = New System.Drawing.Size(288, 224)
        Me.Chart_ERsPRs_Status.TabIndex = 6
        '
        'Chart_PR2
        '
        Me.Chart_PR2.CIQuery = Nothing
        Me.Chart_PR2.DataTable_Base = Nothing
        Me.Chart_PR2.DateGroupingPeriod = PropelSystems.Cimera.Controls.CimeraCommonFunctions.eDateGroupingPeriod.Quarter
        Me.Chart_PR2.GroupBy_Field1 = ""
        Me.Chart_PR2.GroupBy_Field2 = ""
        Me.Chart_PR2.LiveObjects = Nothing
        Me.Chart_PR2.Location = New System.Drawing.Point(0, 232)
        Me.Chart_PR2.Name = "Chart_PR2"
        Me.Chart_PR2.Options_Visible = True
        Me.Chart_PR2.Size = New System.Drawing.Size(880, 352)
        Me.Chart_PR2.TabIndex = 8
        '
        'Form_Dashboard_IT_Dev2
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(888, 590)
        Me.Controls.Add(Me.Chart_PR2)
        Me.Controls.Add(Me.Chart_ERsPRs_Owner)
        Me.Controls.Add(Me.Chart_ERsPRs_Status)
        Me.Controls.Add(Me.Chart_PR_Status)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "Form_Dashboard_IT_Dev2"
        Me.Text = "Problems & Changes Dashboard"
        Me.ResumeLayout(False)

    End Sub

End Class
