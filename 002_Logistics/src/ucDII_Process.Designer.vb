<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucDII_Process
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ShapeControl1 = New SHBShape.ShapeControl.ShapeControl()
        Me.ShapeControl2 = New SHBShape.ShapeControl.ShapeControl()
        Me.ShapeControl3 = New SHBShape.ShapeControl.ShapeControl()
        Me.ShapeControl4 = New SHBShape.ShapeControl.ShapeControl()
        Me.ShapeControl5 = New SHBShape.ShapeControl.ShapeControl()
        Me.ShapeControl6 = New SHBShape.ShapeControl.ShapeControl()
        Me.ShapeControl7 = New SHBShape.ShapeControl.ShapeControl()
        Me.ShapeControl8 = New SHBShape.ShapeControl.ShapeControl()
        Me.ShapeControl9 = New SHBShape.ShapeControl.ShapeControl()
        Me.ShapeControl10 = New SHBShape.ShapeControl.ShapeControl()
        Me.ShapeControl11 = New SHBShape.ShapeControl.ShapeControl()
        Me.ShapeControl12 = New SHBShape.ShapeControl.ShapeControl()
        Me.ShapeControl13 = New SHBShape.ShapeControl.ShapeControl()
        Me.SuspendLayout()
        '
        'ShapeControl1
        '
        Me.ShapeControl1.Animate_Enabled = False
        Me.ShapeControl1.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ShapeControl1.BorderColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ShapeControl1.BorderStyle = System.Drawing.Drawing2D.DashStyle.Solid
        Me.ShapeControl1.BorderWidth = 3
        Me.ShapeControl1.CenterColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ShapeControl1.LinearGradientMode = System.Drawing.Drawing2D.LinearGradientMode.BackwardDiagonal
        Me.ShapeControl1.Location = New System.Drawing.Point(3, 51)
        Me.ShapeControl1.Name = "ShapeControl1"
        Me.ShapeControl1.Ratio = 3
        Me.ShapeControl1.Region_BorderWidth = 2
        Me.ShapeControl1.Shape = SHBShape.ShapeControl.ShapeType.Cylinder
        Me.ShapeControl1.Show_new_plan_button = False
        Me.ShapeControl1.Show_view_button = False
        Me.ShapeControl1.Show_warning_button = False
        Me.ShapeControl1.Size = New System.Drawing.Size(80, 80)
        Me.ShapeControl1.SurroundColor = System.Drawing.Color.Linen
        Me.ShapeControl1.TabIndex = 0
        Me.ShapeControl1.Text = "生产"
        Me.ShapeControl1.Text_Edit_Enabled = True
        Me.ShapeControl1.TimeIndexMax = 30
        Me.ShapeControl1.TimerInterval = 25
        Me.ShapeControl1.UseGradient_Inside = True
        Me.ShapeControl1.UseGradient_Outside = False
        '
        'ShapeControl2
        '
        Me.ShapeControl2.Animate_Enabled = False
        Me.ShapeControl2.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ShapeControl2.BorderColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ShapeControl2.BorderStyle = System.Drawing.Drawing2D.DashStyle.Solid
        Me.ShapeControl2.BorderWidth = 3
        Me.ShapeControl2.CenterColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ShapeControl2.LinearGradientMode = System.Drawing.Drawing2D.LinearGradientMode.BackwardDiagonal
        Me.ShapeControl2.Location = New System.Drawing.Point(89, 79)
        Me.ShapeControl2.Name = "ShapeControl2"
        Me.ShapeControl2.Ratio = 3
        Me.ShapeControl2.Region_BorderWidth = 2
        Me.ShapeControl2.Shape = SHBShape.ShapeControl.ShapeType.Arrow_Right
        Me.ShapeControl2.Show_new_plan_button = False
        Me.ShapeControl2.Show_view_button = False
        Me.ShapeControl2.Show_warning_button = False
        Me.ShapeControl2.Size = New System.Drawing.Size(54, 28)
        Me.ShapeControl2.SurroundColor = System.Drawing.Color.Linen
        Me.ShapeControl2.TabIndex = 0
        Me.ShapeControl2.Text_Edit_Enabled = True
        Me.ShapeControl2.TimeIndexMax = 30
        Me.ShapeControl2.TimerInterval = 25
        Me.ShapeControl2.UseGradient_Inside = True
        Me.ShapeControl2.UseGradient_Outside = False
        '
        'ShapeControl3
        '
        Me.ShapeControl3.Animate_Enabled = False
        Me.ShapeControl3.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ShapeControl3.BorderColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ShapeControl3.BorderStyle = System.Drawing.Drawing2D.DashStyle.Solid
        Me.ShapeControl3.BorderWidth = 3
        Me.ShapeControl3.CenterColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ShapeControl3.LinearGradientMode = System.Drawing.Drawing2D.LinearGradientMode.BackwardDiagonal
        Me.ShapeControl3.Location = New System.Drawing.Point(149, 51)
        Me.ShapeControl3.Name = "ShapeControl3"
        Me.ShapeControl3.Ratio = 3
        Me.ShapeControl3.Region_BorderWidth = 2
        Me.ShapeControl3.Shape = SHBShape.ShapeControl.ShapeType.Cylinder
        Me.ShapeControl3.Show_new_plan_button = False
        Me.ShapeControl3.Show_view_button = False
        Me.ShapeControl3.Show_warning_button = False
        Me.ShapeControl3.Size = New System.Drawing.Size(80, 80)
        Me.ShapeControl3.SurroundColor = System.Drawing.Color.Linen
        Me.ShapeControl3.TabIndex = 0
        Me.ShapeControl3.Text = "包装"
        Me.ShapeControl3.Text_Edit_Enabled = True
        Me.ShapeControl3.TimeIndexMax = 30
        Me.ShapeControl3.TimerInterval = 25
        Me.ShapeControl3.UseGradient_Inside = True
        Me.ShapeControl3.UseGradient_Outside = False
        '
        'ShapeControl4
        '
        Me.ShapeControl4.Animate_Enabled = False
        Me.ShapeControl4.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ShapeControl4.BorderColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ShapeControl4.BorderStyle = System.Drawing.Drawing2D.DashStyle.Solid
        Me.ShapeControl4.BorderWidth = 3
        Me.ShapeControl4.CenterColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ShapeControl4.LinearGradientMode = System.Drawing.Drawing2D.LinearGradientMode.BackwardDiagonal
        Me.ShapeControl4.Location = New System.Drawing.Point(235, 79)
        Me.ShapeControl4.Name = "ShapeControl4"
        Me.ShapeControl4.Ratio = 3
        Me.ShapeControl4.Region_BorderWidth = 2
        Me.ShapeControl4.Shape = SHBShape.ShapeControl.ShapeType.Arrow_Right
        Me.ShapeControl4.Show_new_plan_button = False
        Me.ShapeControl4.Show_view_button = False
        Me.ShapeControl4.Show_warning_button = False
        Me.ShapeControl4.Size = New System.Drawing.Size(54, 28)
        Me.ShapeControl4.SurroundColor = System.Drawing.Color.Linen
        Me.ShapeControl4.TabIndex = 0
        Me.ShapeControl4.Text_Edit_Enabled = True
        Me.ShapeControl4.TimeIndexMax = 30
        Me.ShapeControl4.TimerInterval = 25
        Me.ShapeControl4.UseGradient_Inside = True
        Me.ShapeControl4.UseGradient_Outside = False
        '
        'ShapeControl5
        '
        Me.ShapeControl5.Animate_Enabled = False
        Me.ShapeControl5.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ShapeControl5.BorderColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ShapeControl5.BorderStyle = System.Drawing.Drawing2D.DashStyle.Solid
        Me.ShapeControl5.BorderWidth = 3
        Me.ShapeControl5.CenterColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ShapeControl5.LinearGradientMode = System.Drawing.Drawing2D.LinearGradientMode.BackwardDiagonal
        Me.ShapeControl5.Location = New System.Drawing.Point(295, 51)
        Me.ShapeControl5.Name = "ShapeControl5"
        Me.ShapeControl5.Ratio = 3
        Me.ShapeControl5.Region_BorderWidth = 2
        Me.ShapeControl5.Shape = SHBShape.ShapeControl.ShapeType.Cylinder
        Me.ShapeControl5.Show_new_plan_button = False
        Me.ShapeControl5.Show_view_button = False
        Me.ShapeControl5.Show_warning_button = False
        Me.ShapeControl5.Size = New System.Drawing.Size(80, 80)
        Me.ShapeControl5.SurroundColor = System.Drawing.Color.Linen
        Me.ShapeControl5.TabIndex = 0
        Me.ShapeControl5.Text = "发货"
        Me.ShapeControl5.Text_Edit_Enabled = True
        Me.ShapeControl5.TimeIndexMax = 30
        Me.ShapeControl5.TimerInterval = 25
        Me.ShapeControl5.UseGradient_Inside = True
        Me.ShapeControl5.UseGradient_Outside = False
        '
        'ShapeControl6
        '
        Me.ShapeControl6.Animate_Enabled = False
        Me.ShapeControl6.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ShapeControl6.BorderColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ShapeControl6.BorderStyle = System.Drawing.Drawing2D.DashStyle.Solid
        Me.ShapeControl6.BorderWidth = 3
        Me.ShapeControl6.CenterColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ShapeControl6.LinearGradientMode = System.Drawing.Drawing2D.LinearGradientMode.BackwardDiagonal
        Me.ShapeControl6.Location = New System.Drawing.Point(3, 3)
        Me.ShapeControl6.Name = "ShapeControl6"
        Me.ShapeControl6.Ratio = 3
        Me.ShapeControl6.Region_BorderWidth = 2
        Me.ShapeControl6.Shape = SHBShape.ShapeControl.ShapeType.Retangle
        Me.ShapeControl6.Show_new_plan_button = False
        Me.ShapeControl6.Show_view_button = False
        Me.ShapeControl6.Show_warning_button = False
        Me.ShapeControl6.Size = New System.Drawing.Size(372, 32)
        Me.ShapeControl6.SurroundColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ShapeControl6.TabIndex = 1
        Me.ShapeControl6.Text = "供应商系统"
        Me.ShapeControl6.Text_Edit_Enabled = False
        Me.ShapeControl6.TimeIndexMax = 30
        Me.ShapeControl6.TimerInterval = 25
        Me.ShapeControl6.UseGradient_Inside = False
        Me.ShapeControl6.UseGradient_Outside = True
        '
        'ShapeControl7
        '
        Me.ShapeControl7.Animate_Enabled = False
        Me.ShapeControl7.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ShapeControl7.BorderColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ShapeControl7.BorderStyle = System.Drawing.Drawing2D.DashStyle.Solid
        Me.ShapeControl7.BorderWidth = 3
        Me.ShapeControl7.CenterColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ShapeControl7.LinearGradientMode = System.Drawing.Drawing2D.LinearGradientMode.BackwardDiagonal
        Me.ShapeControl7.Location = New System.Drawing.Point(390, 79)
        Me.ShapeControl7.Name = "ShapeControl7"
        Me.ShapeControl7.Ratio = 3
        Me.ShapeControl7.Region_BorderWidth = 2
        Me.ShapeControl7.Shape = SHBShape.ShapeControl.ShapeType.Arrow_Right
        Me.ShapeControl7.Show_new_plan_button = False
        Me.ShapeControl7.Show_view_button = False
        Me.ShapeControl7.Show_warning_button = False
        Me.ShapeControl7.Size = New System.Drawing.Size(54, 28)
        Me.ShapeControl7.SurroundColor = System.Drawing.Color.MediumAquamarine
        Me.ShapeControl7.TabIndex = 0
        Me.ShapeControl7.Text_Edit_Enabled = True
        Me.ShapeControl7.TimeIndexMax = 30
        Me.ShapeControl7.TimerInterval = 25
        Me.ShapeControl7.UseGradient_Inside = True
        Me.ShapeControl7.UseGradient_Outside = False
        '
        'ShapeControl8
        '
        Me.ShapeControl8.Animate_Enabled = False
        Me.ShapeControl8.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ShapeControl8.BorderColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ShapeControl8.BorderStyle = System.Drawing.Drawing2D.DashStyle.Solid
        Me.ShapeControl8.BorderWidth = 3
        Me.ShapeControl8.CenterColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ShapeControl8.LinearGradientMode = System.Drawing.Drawing2D.LinearGradientMode.BackwardDiagonal
        Me.ShapeControl8.Location = New System.Drawing.Point(450, 51)
        Me.ShapeControl8.Name = "ShapeControl8"
        Me.ShapeControl8.Ratio = 3
        Me.ShapeControl8.Region_BorderWidth = 2
        Me.ShapeControl8.Shape = SHBShape.ShapeControl.ShapeType.Cylinder
        Me.ShapeControl8.Show_new_plan_button = False
        Me.ShapeControl8.Show_view_button = False
        Me.ShapeControl8.Show_warning_button = False
        Me.ShapeControl8.Size = New System.Drawing.Size(80, 80)
        Me.ShapeControl8.SurroundColor = System.Drawing.Color.Linen
        Me.ShapeControl8.TabIndex = 0
        Me.ShapeControl8.Text = "接收"
        Me.ShapeControl8.Text_Edit_Enabled = True
        Me.ShapeControl8.TimeIndexMax = 30
        Me.ShapeControl8.TimerInterval = 25
        Me.ShapeControl8.UseGradient_Inside = True
        Me.ShapeControl8.UseGradient_Outside = False
        '
        'ShapeControl9
        '
        Me.ShapeControl9.Animate_Enabled = False
        Me.ShapeControl9.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ShapeControl9.BorderColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ShapeControl9.BorderStyle = System.Drawing.Drawing2D.DashStyle.Solid
        Me.ShapeControl9.BorderWidth = 3
        Me.ShapeControl9.CenterColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ShapeControl9.LinearGradientMode = System.Drawing.Drawing2D.LinearGradientMode.BackwardDiagonal
        Me.ShapeControl9.Location = New System.Drawing.Point(535, 79)
        Me.ShapeControl9.Name = "ShapeControl9"
        Me.ShapeControl9.Ratio = 3
        Me.ShapeControl9.Region_BorderWidth = 2
        Me.ShapeControl9.Shape = SHBShape.ShapeControl.ShapeType.Arrow_Right
        Me.ShapeControl9.Show_new_plan_button = False
        Me.ShapeControl9.Show_view_button = False
        Me.ShapeControl9.Show_warning_button = False
        Me.ShapeControl9.Size = New System.Drawing.Size(54, 28)
        Me.ShapeControl9.SurroundColor = System.Drawing.Color.MediumAquamarine
        Me.ShapeControl9.TabIndex = 0
        Me.ShapeControl9.Text_Edit_Enabled = True
        Me.ShapeControl9.TimeIndexMax = 30
        Me.ShapeControl9.TimerInterval = 25
        Me.ShapeControl9.UseGradient_Inside = True
        Me.ShapeControl9.UseGradient_Outside = False
        '
        'ShapeControl10
        '
        Me.ShapeControl10.Animate_Enabled = False
        Me.ShapeControl10.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ShapeControl10.BorderColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ShapeControl10.BorderStyle = System.Drawing.Drawing2D.DashStyle.Solid
        Me.ShapeControl10.BorderWidth = 3
        Me.ShapeControl10.CenterColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ShapeControl10.LinearGradientMode = System.Drawing.Drawing2D.LinearGradientMode.BackwardDiagonal
        Me.ShapeControl10.Location = New System.Drawing.Point(595, 51)
        Me.ShapeControl10.Name = "ShapeControl10"
        Me.ShapeControl10.Ratio = 3
        Me.ShapeControl10.Region_BorderWidth = 2
        Me.ShapeControl10.Shape = SHBShape.ShapeControl.ShapeType.Cylinder
        Me.ShapeControl10.Show_new_plan_button = False
        Me.ShapeControl10.Show_view_button = False
        Me.ShapeControl10.Show_warning_button = False
        Me.ShapeControl10.Size = New System.Drawing.Size(80, 80)
        Me.ShapeControl10.SurroundColor = System.Drawing.Color.Linen
        Me.ShapeControl10.TabIndex = 0
        Me.ShapeControl10.Text = "检验"
        Me.ShapeControl10.Text_Edit_Enabled = True
        Me.ShapeControl10.TimeIndexMax = 30
        Me.ShapeControl10.TimerInterval = 25
        Me.ShapeControl10.UseGradient_Inside = True
        Me.ShapeControl10.UseGradient_Outside = False
        '
        'ShapeControl11
        '
        Me.ShapeControl11.Animate_Enabled = False
        Me.ShapeControl11.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ShapeControl11.BorderColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ShapeControl11.BorderStyle = System.Drawing.Drawing2D.DashStyle.Solid
        Me.ShapeControl11.BorderWidth = 3
        Me.ShapeControl11.CenterColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ShapeControl11.LinearGradientMode = System.Drawing.Drawing2D.LinearGradientMode.BackwardDiagonal
        Me.ShapeControl11.Location = New System.Drawing.Point(693, 79)
        Me.ShapeControl11.Name = "ShapeControl11"
        Me.ShapeControl11.Ratio = 3
        Me.ShapeControl11.Region_BorderWidth = 2
        Me.ShapeControl11.Shape = SHBShape.ShapeControl.ShapeType.Arrow_Right
        Me.ShapeControl11.Show_new_plan_button = False
        Me.ShapeControl11.Show_view_button = False
        Me.ShapeControl11.Show_warning_button = False
        Me.ShapeControl11.Size = New System.Drawing.Size(54, 28)
        Me.ShapeControl11.SurroundColor = System.Drawing.Color.MediumAquamarine
        Me.ShapeControl11.TabIndex = 0
        Me.ShapeControl11.Text = "合格"
        Me.ShapeControl11.Text_Edit_Enabled = True
        Me.ShapeControl11.TimeIndexMax = 30
        Me.ShapeControl11.TimerInterval = 25
        Me.ShapeControl11.UseGradient_Inside = True
        Me.ShapeControl11.UseGradient_Outside = False
        '
        'ShapeControl12
        '
        Me.ShapeControl12.Animate_Enabled = False
        Me.ShapeControl12.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ShapeControl12.BorderColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ShapeControl12.BorderStyle = System.Drawing.Drawing2D.DashStyle.Solid
        Me.ShapeControl12.BorderWidth = 3
        Me.ShapeControl12.CenterColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ShapeControl12.LinearGradientMode = System.Drawing.Drawing2D.LinearGradientMode.BackwardDiagonal
        Me.ShapeControl12.Location = New System.Drawing.Point(753, 51)
        Me.ShapeControl12.Name = "ShapeControl12"
        Me.ShapeControl12.Ratio = 3
        Me.ShapeControl12.Region_BorderWidth = 2
        Me.ShapeControl12.Shape = SHBShape.ShapeControl.ShapeType.Cylinder
        Me.ShapeControl12.Show_new_plan_button = False
        Me.ShapeControl12.Show_view_button = False
        Me.ShapeControl12.Show_warning_button = False
        Me.ShapeControl12.Size = New System.Drawing.Size(80, 80)
        Me.ShapeControl12.SurroundColor = System.Drawing.Color.Linen
        Me.ShapeControl12.TabIndex = 0
        Me.ShapeControl12.Text = "入库"
        Me.ShapeControl12.Text_Edit_Enabled = True
        Me.ShapeControl12.TimeIndexMax = 30
        Me.ShapeControl12.TimerInterval = 25
        Me.ShapeControl12.UseGradient_Inside = True
        Me.ShapeControl12.UseGradient_Outside = False
        '
        'ShapeControl13
        '
        Me.ShapeControl13.Animate_Enabled = False
        Me.ShapeControl13.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ShapeControl13.BorderColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ShapeControl13.BorderStyle = System.Drawing.Drawing2D.DashStyle.Solid
        Me.ShapeControl13.BorderWidth = 3
        Me.ShapeControl13.CenterColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ShapeControl13.LinearGradientMode = System.Drawing.Drawing2D.LinearGradientMode.BackwardDiagonal
        Me.ShapeControl13.Location = New System.Drawing.Point(450, 3)
        Me.ShapeControl13.Name = "ShapeControl13"
        Me.ShapeControl13.Ratio = 3
        Me.ShapeControl13.Region_BorderWidth = 2
        Me.ShapeControl13.Shape = SHBShape.ShapeControl.ShapeType.Retangle
        Me.ShapeControl13.Show_new_plan_button = False
        Me.ShapeControl13.Show_view_button = False
        Me.ShapeControl13.Show_warning_button = False
        Me.ShapeControl13.Size = New System.Drawing.Size(372, 32)
        Me.ShapeControl13.SurroundColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ShapeControl13.TabIndex = 1
        Me.ShapeControl13.Text = "物流+检验"
        Me.ShapeControl13.Text_Edit_Enabled = False
        Me.ShapeControl13.TimeIndexMax = 30
        Me.ShapeControl13.TimerInterval = 25
        Me.ShapeControl13.UseGradient_Inside = False
        Me.ShapeControl13.UseGradient_Outside = True
        '
        'ucDII_Process
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ShapeControl12)
        Me.Controls.Add(Me.ShapeControl11)
        Me.Controls.Add(Me.ShapeControl10)
        Me.Controls.Add(Me.ShapeControl9)
        Me.Controls.Add(Me.ShapeControl8)
        Me.Controls.Add(Me.ShapeControl7)
        Me.Controls.Add(Me.ShapeControl5)
        Me.Controls.Add(Me.ShapeControl4)
        Me.Controls.Add(Me.ShapeControl3)
        Me.Controls.Add(Me.ShapeControl2)
        Me.Controls.Add(Me.ShapeControl1)
        Me.Controls.Add(Me.ShapeControl13)
        Me.Controls.Add(Me.ShapeControl6)
        Me.Name = "ucDII_Process"
        Me.Size = New System.Drawing.Size(856, 159)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ShapeControl1 As SHBShape.ShapeControl.ShapeControl
    Friend WithEvents ShapeControl2 As SHBShape.ShapeControl.ShapeControl
    Friend WithEvents ShapeControl3 As SHBShape.ShapeControl.ShapeControl
    Friend WithEvents ShapeControl4 As SHBShape.ShapeControl.ShapeControl
    Friend WithEvents ShapeControl5 As SHBShape.ShapeControl.ShapeControl
    Friend WithEvents ShapeControl6 As SHBShape.ShapeControl.ShapeControl
    Friend WithEvents ShapeControl7 As SHBShape.ShapeControl.ShapeControl
    Friend WithEvents ShapeControl8 As SHBShape.ShapeControl.ShapeControl
    Friend WithEvents ShapeControl9 As SHBShape.ShapeControl.ShapeControl
    Friend WithEvents ShapeControl10 As SHBShape.ShapeControl.ShapeControl
    Friend WithEvents ShapeControl11 As SHBShape.ShapeControl.ShapeControl
    Friend WithEvents ShapeControl12 As SHBShape.ShapeControl.ShapeControl
    Friend WithEvents ShapeControl13 As SHBShape.ShapeControl.ShapeControl

End Class
