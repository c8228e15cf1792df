<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DatabaseGradientManualForm
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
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

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        TabControl1 = New TabControl()
        S = New TabPage()
        ResetContrastButton = New Button()
        ResetBrightnessButton = New Button()
        ResetLightnessButton = New Button()
        ResetSaturationButton = New Button()
        ResetHueButton = New Button()
        Label6 = New Label()
        ContrastNumericUpDown = New NumericUpDown()
        BrightnessNumericUpDown = New NumericUpDown()
        LightnessNumericUpDown = New NumericUpDown()
        SaturationNumericUpDown = New NumericUpDown()
        HueNumericUpDown = New NumericUpDown()
        ContrastTrackBar = New TrackBar()
        Label5 = New Label()
        Label4 = New Label()
        LightnessTrackBar = New TrackBar()
        Label3 = New Label()
        Label2 = New Label()
        BrightnessTrackBar = New TrackBar()
        SaturationTrackBar = New TrackBar()
        HueTrackBar = New TrackBar()
        Label1 = New Label()
        DiscardChangesButton = New Button()
        ApplyChangesButton = New Button()
        GradientPictureBox = New PictureBox()
        SwitchGradientModeButton = New Button()
        Label7 = New Label()
        SwitchToleranceNumericUpDown = New NumericUpDown()
        Label8 = New Label()
        TabControl1.SuspendLayout()
        S.SuspendLayout()
        CType(ContrastNumericUpDown, ComponentModel.ISupportInitialize).BeginInit()
        CType(BrightnessNumericUpDown, ComponentModel.ISupportInitialize).BeginInit()
        CType(LightnessNumericUpDown, ComponentModel.ISupportInitialize).BeginInit()
        CType(SaturationNumericUpDown, ComponentModel.ISupportInitialize).BeginInit()
        CType(HueNumericUpDown, ComponentModel.ISupportInitialize).BeginInit()
        CType(ContrastTrackBar, ComponentModel.ISupportInitialize).BeginInit()
        CType(LightnessTrackBar, ComponentModel.ISupportInitialize).BeginInit()
        CType(BrightnessTrackBar, ComponentModel.ISupportInitialize).BeginInit()
        CType(SaturationTrackBar, ComponentModel.ISupportInitialize).BeginInit()
        CType(HueTrackBar, ComponentModel.ISupportInitialize).BeginInit()
        CType(GradientPictureBox, ComponentModel.ISupportInitialize).BeginInit()
        CType(SwitchToleranceNumericUpDown, ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' TabControl1
        ' 
        TabControl1.Controls.Add(S)
        TabControl1.Location = New Point(12, 70)
        TabControl1.Name = "TabControl1"
        TabControl1.SelectedIndex = 0
        TabControl1.Size = New Size(476, 270)
        TabControl1.TabIndex = 0
        ' 
        ' S
        ' 
        S.Controls.Add(ResetContrastButton)
        S.Controls.Add(ResetBrightnessButton)
        S.Controls.Add(ResetLightnessButton)
        S.Controls.Add(ResetSaturationButton)
        S.Controls.Add(ResetHueButton)
        S.Controls.Add(Label6)
        S.Controls.Add(ContrastNumericUpDown)
        S.Controls.Add(BrightnessNumericUpDown)
        S.Controls.Add(LightnessNumericUpDown)
        S.Controls.Add(SaturationNumericUpDown)
        S.Controls.Add(HueNumericUpDown)
        S.Controls.Add(ContrastTrackBar)
        S.Controls.Add(Label5)
        S.Controls.Add(Label4)
        S.Controls.Add(LightnessTrackBar)
        S.Controls.Add(Label3)
        S.Controls.Add(Label2)
        S.Controls.Add(BrightnessTrackBar)
        S.Controls.Add(SaturationTrackBar)
        S.Controls.Add(HueTrackBar)
        S.Controls.Add(Label1)
        S.Location = New Point(4, 24)
        S.Name = "S"
        S.Padding = New Padding(3)
        S.Size = New Size(468, 242)
        S.TabIndex = 0
        S.Text = "Basic color options"
        S.UseVisualStyleBackColor = True
        ' 
        ' ResetContrastButton
        ' 
        ResetContrastButton.Font = New Font("Segoe UI", 10F, FontStyle.Regular, GraphicsUnit.Point)
        ResetContrastButton.Location = New Point(437, 203)
        ResetContrastButton.Name = "ResetContrastButton"
        ResetContrastButton.Size = New Size(24, 24)
        ResetContrastButton.TabIndex = 22
        ResetContrastButton.Text = "×"
        ResetContrastButton.UseVisualStyleBackColor = True
        ' 
        ' ResetBrightnessButton
        ' 
        ResetBrightnessButton.Font = New Font("Segoe UI", 10F, FontStyle.Regular, GraphicsUnit.Point)
        ResetBrightnessButton.Location = New Point(437, 164)
        ResetBrightnessButton.Name = "ResetBrightnessButton"
        ResetBrightnessButton.Size = New Size(24, 24)
        ResetBrightnessButton.TabIndex = 21
        ResetBrightnessButton.Text = "×"
        ResetBrightnessButton.UseVisualStyleBackColor = True
        ' 
        ' ResetLightnessButton
        ' 
        ResetLightnessButton.Font = New Font("Segoe UI", 10F, FontStyle.Regular, GraphicsUnit.Point)
        ResetLightnessButton.Location = New Point(437, 125)
        ResetLightnessButton.Name = "ResetLightnessButton"
        ResetLightnessButton.Size = New Size(24, 24)
        ResetLightnessButton.TabIndex = 20
        ResetLightnessButton.Text = "×"
        ResetLightnessButton.UseVisualStyleBackColor = True
        ' 
        ' ResetSaturationButton
        ' 
        ResetSaturationButton.Font = New Font("Segoe UI", 10F, FontStyle.Regular, GraphicsUnit.Point)
        ResetSaturationButton.Location = New Point(437, 85)
        ResetSaturationButton.Name = "ResetSaturationButton"
        ResetSaturationButton.Size = New Size(24, 24)
        ResetSaturationButton.TabIndex = 19
        ResetSaturationButton.Text = "×"
        ResetSaturationButton.UseVisualStyleBackColor = True
        ' 
        ' ResetHueButton
        ' 
        ResetHueButton.Font = New Font("Segoe UI", 10F, FontStyle.Regular, GraphicsUnit.Point)
        ResetHueButton.Location = New Point(437, 43)
        ResetHueButton.Name = "ResetHueButton"
        ResetHueButton.Size = New Size(24, 24)
        ResetHueButton.TabIndex = 18
        ResetHueButton.Text = "×"
        ResetHueButton.UseVisualStyleBackColor = True
        ' 
        ' Label6
        ' 
        Label6.AutoSize = True
        Label6.Location = New Point(6, 12)
        Label6.Name = "Label6"
        Label6.Size = New Size(313, 15)
        Label6.TabIndex = 15
        Label6.Text = "Adjust the color components here to change the gradient."
        ' 
        ' ContrastNumericUpDown
        ' 
        ContrastNumericUpDown.Location = New Point(380, 204)
        ContrastNumericUpDown.Minimum = New Decimal(New Integer() {100, 0, 0, -2147483648})
        ContrastNumericUpDown.Name = "ContrastNumericUpDown"
        ContrastNumericUpDown.Size = New Size(52, 23)
        ContrastNumericUpDown.TabIndex = 14
        ' 
        ' BrightnessNumericUpDown
        ' 
        BrightnessNumericUpDown.Location = New Point(380, 165)
        BrightnessNumericUpDown.Minimum = New Decimal(New Integer() {100, 0, 0, -2147483648})
        BrightnessNumericUpDown.Name = "BrightnessNumericUpDown"
        BrightnessNumericUpDown.Size = New Size(52, 23)
        BrightnessNumericUpDown.TabIndex = 13
        ' 
        ' LightnessNumericUpDown
        ' 
        LightnessNumericUpDown.Location = New Point(380, 126)
        LightnessNumericUpDown.Minimum = New Decimal(New Integer() {100, 0, 0, -2147483648})
        LightnessNumericUpDown.Name = "LightnessNumericUpDown"
        LightnessNumericUpDown.Size = New Size(52, 23)
        LightnessNumericUpDown.TabIndex = 12
        ' 
        ' SaturationNumericUpDown
        ' 
        SaturationNumericUpDown.Location = New Point(380, 86)
        SaturationNumericUpDown.Minimum = New Decimal(New Integer() {100, 0, 0, -2147483648})
        SaturationNumericUpDown.Name = "SaturationNumericUpDown"
        SaturationNumericUpDown.Size = New Size(52, 23)
        SaturationNumericUpDown.TabIndex = 11
        ' 
        ' HueNumericUpDown
        ' 
        HueNumericUpDown.Location = New Point(380, 44)
        HueNumericUpDown.Maximum = New Decimal(New Integer() {180, 0, 0, 0})
        HueNumericUpDown.Minimum = New Decimal(New Integer() {180, 0, 0, -2147483648})
        HueNumericUpDown.Name = "HueNumericUpDown"
        HueNumericUpDown.Size = New Size(52, 23)
        HueNumericUpDown.TabIndex = 10
        ' 
        ' ContrastTrackBar
        ' 
        ContrastTrackBar.AutoSize = False
        ContrastTrackBar.Location = New Point(80, 203)
        ContrastTrackBar.Maximum = 100
        ContrastTrackBar.Minimum = -100
        ContrastTrackBar.Name = "ContrastTrackBar"
        ContrastTrackBar.Size = New Size(290, 30)
        ContrastTrackBar.TabIndex = 9
        ContrastTrackBar.TickStyle = TickStyle.None
        ' 
        ' Label5
        ' 
        Label5.Location = New Point(6, 203)
        Label5.Name = "Label5"
        Label5.Size = New Size(70, 20)
        Label5.TabIndex = 8
        Label5.Text = "Contrast"
        Label5.TextAlign = ContentAlignment.MiddleRight
        ' 
        ' Label4
        ' 
        Label4.Location = New Point(3, 164)
        Label4.Name = "Label4"
        Label4.Size = New Size(70, 20)
        Label4.TabIndex = 7
        Label4.Text = "Brightness"
        Label4.TextAlign = ContentAlignment.MiddleRight
        ' 
        ' LightnessTrackBar
        ' 
        LightnessTrackBar.AutoSize = False
        LightnessTrackBar.Location = New Point(80, 123)
        LightnessTrackBar.Maximum = 100
        LightnessTrackBar.Minimum = -100
        LightnessTrackBar.Name = "LightnessTrackBar"
        LightnessTrackBar.Size = New Size(290, 30)
        LightnessTrackBar.TabIndex = 6
        LightnessTrackBar.TickStyle = TickStyle.None
        ' 
        ' Label3
        ' 
        Label3.Location = New Point(6, 125)
        Label3.Name = "Label3"
        Label3.Size = New Size(70, 20)
        Label3.TabIndex = 5
        Label3.Text = "Lightness"
        Label3.TextAlign = ContentAlignment.MiddleRight
        ' 
        ' Label2
        ' 
        Label2.Location = New Point(6, 85)
        Label2.Name = "Label2"
        Label2.Size = New Size(70, 20)
        Label2.TabIndex = 4
        Label2.Text = "Saturation"
        Label2.TextAlign = ContentAlignment.MiddleRight
        ' 
        ' BrightnessTrackBar
        ' 
        BrightnessTrackBar.AutoSize = False
        BrightnessTrackBar.Location = New Point(80, 163)
        BrightnessTrackBar.Maximum = 100
        BrightnessTrackBar.Minimum = -100
        BrightnessTrackBar.Name = "BrightnessTrackBar"
        BrightnessTrackBar.Size = New Size(290, 30)
        BrightnessTrackBar.TabIndex = 3
        BrightnessTrackBar.TickStyle = TickStyle.None
        ' 
        ' SaturationTrackBar
        ' 
        SaturationTrackBar.AutoSize = False
        SaturationTrackBar.Location = New Point(80, 83)
        SaturationTrackBar.Maximum = 100
        SaturationTrackBar.Minimum = -100
        SaturationTrackBar.Name = "SaturationTrackBar"
        SaturationTrackBar.Size = New Size(290, 30)
        SaturationTrackBar.TabIndex = 2
        SaturationTrackBar.TickStyle = TickStyle.None
        ' 
        ' HueTrackBar
        ' 
        HueTrackBar.AutoSize = False
        HueTrackBar.Location = New Point(80, 43)
        HueTrackBar.Maximum = 180
        HueTrackBar.Minimum = -180
        HueTrackBar.Name = "HueTrackBar"
        HueTrackBar.Size = New Size(290, 30)
        HueTrackBar.TabIndex = 1
        HueTrackBar.TickStyle = TickStyle.None
        ' 
        ' Label1
        ' 
        Label1.Location = New Point(6, 43)
        Label1.Name = "Label1"
        Label1.Size = New Size(70, 20)
        Label1.TabIndex = 0
        Label1.Text = "Hue"
        Label1.TextAlign = ContentAlignment.MiddleRight
        ' 
        ' DiscardChangesButton
        ' 
        DiscardChangesButton.Enabled = False
        DiscardChangesButton.Location = New Point(127, 358)
        DiscardChangesButton.Name = "DiscardChangesButton"
        DiscardChangesButton.Size = New Size(110, 32)
        DiscardChangesButton.TabIndex = 17
        DiscardChangesButton.Text = "Discard changes"
        DiscardChangesButton.UseVisualStyleBackColor = True
        ' 
        ' ApplyChangesButton
        ' 
        ApplyChangesButton.Enabled = False
        ApplyChangesButton.Location = New Point(12, 359)
        ApplyChangesButton.Name = "ApplyChangesButton"
        ApplyChangesButton.Size = New Size(109, 32)
        ApplyChangesButton.TabIndex = 16
        ApplyChangesButton.Text = "Apply changes"
        ApplyChangesButton.UseVisualStyleBackColor = True
        ' 
        ' GradientPictureBox
        ' 
        GradientPictureBox.BorderStyle = BorderStyle.FixedSingle
        GradientPictureBox.Location = New Point(16, 12)
        GradientPictureBox.Name = "GradientPictureBox"
        GradientPictureBox.Size = New Size(468, 35)
        GradientPictureBox.SizeMode = PictureBoxSizeMode.StretchImage
        GradientPictureBox.TabIndex = 1
        GradientPictureBox.TabStop = False
        ' 
        ' SwitchGradientModeButton
        ' 
        SwitchGradientModeButton.Location = New Point(330, 371)
        SwitchGradientModeButton.Name = "SwitchGradientModeButton"
        SwitchGradientModeButton.Size = New Size(158, 32)
        SwitchGradientModeButton.TabIndex = 23
        SwitchGradientModeButton.Text = "Switch gradient mode"
        SwitchGradientModeButton.UseVisualStyleBackColor = True
        ' 
        ' Label7
        ' 
        Label7.AutoSize = True
        Label7.Location = New Point(289, 346)
        Label7.Name = "Label7"
        Label7.Size = New Size(121, 15)
        Label7.TabIndex = 24
        Label7.Text = "Tolerance for switch : "
        ' 
        ' SwitchToleranceNumericUpDown
        ' 
        SwitchToleranceNumericUpDown.Location = New Point(409, 342)
        SwitchToleranceNumericUpDown.Maximum = New Decimal(New Integer() {5, 0, 0, 0})
        SwitchToleranceNumericUpDown.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        SwitchToleranceNumericUpDown.Name = "SwitchToleranceNumericUpDown"
        SwitchToleranceNumericUpDown.Size = New Size(39, 23)
        SwitchToleranceNumericUpDown.TabIndex = 25
        SwitchToleranceNumericUpDown.Value = New Decimal(New Integer() {3, 0, 0, 0})
        ' 
        ' Label8
        ' 
        Label8.AutoSize = True
        Label8.Location = New Point(453, 346)
        Label8.Name = "Label8"
        Label8.Size = New Size(35, 15)
        Label8.TabIndex = 26
        Label8.Text = "bytes"
        ' 
        ' DatabaseGradientManualForm
        ' 
        AutoScaleDimensions = New SizeF(7F, 15F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(500, 408)
        Controls.Add(Label8)
        Controls.Add(SwitchToleranceNumericUpDown)
        Controls.Add(Label7)
        Controls.Add(SwitchGradientModeButton)
        Controls.Add(GradientPictureBox)
        Controls.Add(TabControl1)
        Controls.Add(DiscardChangesButton)
        Controls.Add(ApplyChangesButton)
        FormBorderStyle = FormBorderStyle.None
        Name = "DatabaseGradientManualForm"
        Text = "DatabaseGradientManualForm"
        TabControl1.ResumeLayout(False)
        S.ResumeLayout(False)
        S.PerformLayout()
        CType(ContrastNumericUpDown, ComponentModel.ISupportInitialize).EndInit()
        CType(BrightnessNumericUpDown, ComponentModel.ISupportInitialize).EndInit()
        CType(LightnessNumericUpDown, ComponentModel.ISupportInitialize).EndInit()
        CType(SaturationNumericUpDown, ComponentModel.ISupportInitialize).EndInit()
        CType(HueNumericUpDown, ComponentModel.ISupportInitialize).EndInit()
        CType(ContrastTrackBar, ComponentModel.ISupportInitialize).EndInit()
        CType(LightnessTrackBar, ComponentModel.ISupportInitialize).EndInit()
        CType(BrightnessTrackBar, ComponentModel.ISupportInitialize).EndInit()
        CType(SaturationTrackBar, ComponentModel.ISupportInitialize).EndInit()
        CType(HueTrackBar, ComponentModel.ISupportInitialize).EndInit()
        CType(GradientPictureBox, ComponentModel.ISupportInitialize).EndInit()
        CType(SwitchToleranceNumericUpDown, ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)
        PerformLayout()
    End Sub

    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents S As TabPage
    Friend WithEvents GradientPictureBox As PictureBox
    Friend WithEvents HueTrackBar As TrackBar
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents BrightnessTrackBar As TrackBar
    Friend WithEvents SaturationTrackBar As TrackBar
    Friend WithEvents Label3 As Label
    Friend WithEvents ContrastTrackBar As TrackBar
    Friend WithEvents Label5 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents LightnessTrackBar As TrackBar
    Friend WithEvents ContrastNumericUpDown As NumericUpDown
    Friend WithEvents BrightnessNumericUpDown As NumericUpDown
    Friend WithEvents LightnessNumericUpDown As NumericUpDown
    Friend WithEvents SaturationNumericUpDown As NumericUpDown
    Friend WithEvents HueNumericUpDown As NumericUpDown
    Friend WithEvents ResetContrastButton As Button
    Friend WithEvents ResetBrightnessButton As Button
    Friend WithEvents ResetLightnessButton As Button
    Friend WithEvents ResetSaturationButton As Button
    Friend WithEvents ResetHueButton As Button
    Friend WithEvents DiscardChangesButton As Button
    Friend WithEvents ApplyChangesButton As Button
    Friend WithEvents Label6 As Label
    Friend WithEvents SwitchGradientModeButton As Button
    Friend WithEvents Label7 As Label
    Friend WithEvents SwitchToleranceNumericUpDown As NumericUpDown
    Friend WithEvents Label8 As Label
End Class
