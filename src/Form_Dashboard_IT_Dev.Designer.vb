Partial Class Form_Dashboard_IT_Dev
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

    Friend WithEvents Chart_HardwareType As PropelSystems.Cimera.Controls.ChartControl
    Friend WithEvents Chart_HardwareLocation As PropelSystems.Cimera.Controls.ChartControl
    Friend WithEvents Chart_HardwareOwner As PropelSystems.Cimera.Controls.ChartControl

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Form_Dashboard_IT_Dev))
        Me.Chart_HardwareType = New PropelSystems.Cimera.Controls.ChartControl
        Me.Chart_HardwareLocation = New PropelSystems.Cimera.Controls.ChartControl
        Me.Chart_HardwareOwner = New PropelSystems.Cimera.Controls.ChartControl
        Me.Chart_HardwareStatus = New PropelSystems.Cimera.Controls.ChartControl
        Me.SuspendLayout()
        '
        'Chart_HardwareType
        '
        Me.Chart_HardwareType.CIQuery = Nothing
        Me.Chart_HardwareType.DataTable_Base = Nothing
        Me.Chart_HardwareType.DateGroupingPeriod = PropelSystems.Cimera.Controls.CimeraCommonFunctions.eDateGroupingPeriod.Quarter
        Me.Chart_HardwareType.GroupBy_Field1 = ""
        Me.Chart_HardwareType.GroupBy_Field2 = ""
        Me.Chart_HardwareType.LiveObjects = Nothing
        Me.Chart_HardwareType.Location = New System.Drawing.Point(464, 8)
        Me.Chart_HardwareType.Name = "Chart_HardwareType"
        Me.Chart_HardwareType.Options_Visible = True
        Me.Chart_HardwareType.Size = New System.Drawing.Size(416, 312)
        Me.Chart_HardwareType.TabIndex = 7
        '
        'Chart_HardwareLocation
        '
        Me.Chart_HardwareLocation.CIQuery = Nothing
        Me.Chart_HardwareLocation.DataTable_Base = Nothing
        Me.Chart_HardwareLocation.DateGroupingPeriod = PropelSystems.Cimera.Controls.CimeraCommonFunctions.eDateGroupingPeriod.Quarter
        Me.Chart_HardwareLocation.GroupBy_Field1 = ""
        Me.Chart_HardwareLocation.GroupBy_Field2 = ""
        Me.Chart_HardwareLocation.LiveObjects = Nothing
        Me.Chart_HardwareLocation.Location = New System.Drawing.Point(8, 8)
        Me.Chart_HardwareLocation.Name = "Chart_HardwareLocation"
        Me.Chart_HardwareLocation.Options_Visible = True
        Me.Chart_HardwareLocation.Size = New System.Drawing.Size(440, 312)
        Me.Chart_HardwareLocation.TabIndex = 8
        '
        'Chart_HardwareOwner
        '
        Me.Chart_HardwareOwner.CIQuery = Nothing
        Me.Chart_HardwareOwner.DataTable_Base = Nothing
        Me.Chart_HardwareOwner.DateGroupingPeriod = PropelSystems.Cimera.Controls.CimeraCommonFunctions.eDateGroupingPeriod.Quarter
        Me.Chart_HardwareOwner.GroupBy_Field1 = ""
        Me.Chart_HardwareOwner.GroupBy_Field2 = ""
        Me.Chart_HardwareOwner.LiveObjects = Nothing
        Me.Chart_HardwareOwner.Location = New System.Drawing.Point(8, 328)
        Me.Chart_HardwareOwner.Name = "Chart_HardwareOwner"
        Me.Chart_HardwareOwner.Options_Visible = True
        Me.Chart_HardwareOwner.Size = New System.Drawing.Size(440, 248)
        Me.Chart_HardwareOwner.TabIndex = 9
        '
        'Chart_HardwareStatus
        '
        Me.Chart_HardwareStatus.CIQuery = Nothing
        Me.Chart_HardwareStatus.DataTable_Base = Nothing
        Me.Chart_HardwareStatus.DateGroupingPeriod = PropelSystems.Cimera.Controls.CimeraCommonFunctions.eDateGroupingPeriod.Quarter
        Me.Chart_HardwareStatus.GroupBy_Field1 = ""
        Me.Chart_HardwareStatus.GroupBy_Field2 = ""
        Me.Chart_HardwareStatus.LiveObjects = Nothing
        Me.Chart_HardwareStatus.Location = New System.Drawing.Point(464, 328)
        Me.Chart_HardwareStatus.Name = "Chart_HardwareStatus"
        Me.Chart_HardwareStatus.Options_Visible = True
        Me.Chart_HardwareStatus.Size = New System.Drawing.Size(416, 248)
        Me.Chart_HardwareStatus.TabIndex = 10
        '
        'Form_Dashboard_IT_Dev
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(904, 590)
        Me.Controls.Add(Me.Chart_HardwareStatus)
        Me.Controls.Add(Me.Chart_HardwareOwner)
        Me.Controls.Add(Me.Chart_HardwareLocation)
        Me.Controls.Add(Me.Chart_HardwareType)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "Form_Dashboard_IT_Dev"
        Me.Text = "Hardware Dashboard"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Chart_HardwareStatus As PropelSystems.Cimera.Controls.ChartControl

End Class
