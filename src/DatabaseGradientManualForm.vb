''' <summary>
''' A Windows Forms editor that adjusts a gradient's hue, saturation, lightness, brightness and
''' contrast and publishes the result as temporaryGradient for the parent form to preview and apply.
''' Each trackbar handler copies its value into the paired NumericUpDown and re-renders, while the
''' NumericUpDown handlers write back to the trackbar only when the change did not start at the
''' slider, which sliderChanging tracks. freezeUpdate lets a batch of resets run without rendering
''' at each step, followed by one explicit render. Every render starts from currentPicture, which is
''' set only at construction or refresh, so adjustments never compound. Switching mode converts
''' temporaryGradient to a generated type with a tolerance and hands it to the parent.
''' </summary>
Public Class DatabaseGradientManualForm

    Private parentGradientForm As DatabaseGradientsForm

    Private originalGradient As RMXGEN_Gradient
    Private originalPicture As Bitmap

    ''' <summary>
    ''' Base bitmap every render reads from; it is never disposed by the render path, so it stays
    ''' valid across slider moves.
    ''' </summary>
    Private currentPicture As Bitmap

    ''' <summary>
    ''' True while a trackbar handler is pushing its value into the NumericUpDown, so that control's
    ''' handler does not write back to the trackbar.
    ''' </summary>
    Private sliderChanging As Boolean

    ''' <summary>
    ''' While True, renders stop right after button enablement is updated, so resetting five
    ''' controls costs no image work.
    ''' </summary>
    Private freezeUpdate As Boolean

    ''' <summary>
    ''' Replaced by a new object on every render, so a reference taken earlier goes stale after the
    ''' next slider change.
    ''' </summary>
    Public temporaryGradient As RMXGEN_Gradient

    Private redCurvePoints(255) As Point
    Private greenCurvePoints(255) As Point
    Private blueCurvePoints(255) As Point

    Private isDragging As Boolean = False
    Private dragPointIndex As Integer = -1

    Public Sub New(parentForm As DatabaseGradientsForm, gradientColor As RMXGEN_Gradient)
        MyBase.New()

        InitializeComponent()

        parentGradientForm = parentForm

        originalGradient = gradientColor.Clone
        temporaryGradient = gradientColor.Clone
        originalPicture = gradientColor.Picture(35)

        ' A separate copy, so the base is a different instance from originalPicture.
        currentPicture = New Bitmap(originalPicture)
    End Sub

    Public Sub RefreshWithNewGradient(gradientColor As RMXGEN_Gradient)
        originalGradient = gradientColor.Clone
        temporaryGradient = gradientColor.Clone
        originalPicture = gradientColor.Picture(35)

        currentPicture = New Bitmap(originalPicture)

        ' Setting each NumericUpDown fires its handler, which moves the trackbar and reaches
        ' UpdateGradientFromHSLBC; the freeze makes those calls stop after enabling buttons.
        freezeUpdate = True

        HueNumericUpDown.Value = 0
        SaturationNumericUpDown.Value = 0
        LightnessNumericUpDown.Value = 0
        BrightnessNumericUpDown.Value = 0
        ContrastNumericUpDown.Value = 0

        freezeUpdate = False

        ' Renders once from the new base even when every control was already zero and no change
        ' event fired.
        UpdateGradientFromHSLBC()
    End Sub

    Private Sub DatabaseGradientManualForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        GradientPictureBox.Image = currentPicture
    End Sub


    Private Sub HueTrackBar_ValueChanged(sender As Object, e As EventArgs) Handles HueTrackBar.ValueChanged
        ' The flag makes the NumericUpDown handler return early instead of assigning back to this
        ' trackbar.
        sliderChanging = True
        HueNumericUpDown.Value = HueTrackBar.Value
        UpdateGradientFromHSLBC()
        sliderChanging = False
    End Sub

    Private Sub SaturationTrackBar_ValueChanged(sender As Object, e As EventArgs) Handles SaturationTrackBar.ValueChanged
        sliderChanging = True
        SaturationNumericUpDown.Value = SaturationTrackBar.Value
        UpdateGradientFromHSLBC()
        sliderChanging = False
    End Sub

    Private Sub LightnessTrackBar_ValueChanged(sender As Object, e As EventArgs) Handles LightnessTrackBar.ValueChanged
        sliderChanging = True
        LightnessNumericUpDown.Value = LightnessTrackBar.Value
        UpdateGradientFromHSLBC()
        sliderChanging = False
    End Sub

    Private Sub BrightnessTrackBar_ValueChanged(sender As Object, e As EventArgs) Handles BrightnessTrackBar.ValueChanged
        sliderChanging = True
        BrightnessNumericUpDown.Value = BrightnessTrackBar.Value
        UpdateGradientFromHSLBC()
        sliderChanging = False
    End Sub

    Private Sub ContrastTrackBar_ValueChanged(sender As Object, e As EventArgs) Handles ContrastTrackBar.ValueChanged
        sliderChanging = True
        ContrastNumericUpDown.Value = ContrastTrackBar.Value
        UpdateGradientFromHSLBC()
        sliderChanging = False
    End Sub

    Public Function HasGradientBeenModified() As Boolean
        ' True when any of the five trackbars is nonzero; with all at zero this is Not(True)
        ' OrElse False, which is False, and with Hue at 10 it is Not(False), which is True.
        Return Not (HueTrackBar.Value = 0 And SaturationTrackBar.Value = 0 And LightnessTrackBar.Value = 0 And BrightnessTrackBar.Value = 0) OrElse ContrastTrackBar.Value <> 0
    End Function

    Private Sub UpdateGradientFromHSLBC()

        ' Button state is set before the freeze check, so it stays correct during frozen batch
        ' resets.
        Dim isModified As Boolean = HasGradientBeenModified()

        ApplyChangesButton.Enabled = isModified
        DiscardChangesButton.Enabled = isModified

        If freezeUpdate Then
            Return
        End If

        If currentPicture Is Nothing Then
            Return
        End If

        Dim hueVal As Single = HueTrackBar.Value
        ' Example: Saturation 50 gives 1.5 and 0 gives 1.0; Lightness 50 gives 0.5; Brightness or
        ' Contrast 50 each give 0.25. Hue is passed unscaled.
        Dim saturationVal As Single = (SaturationTrackBar.Value + 100) / 100
        Dim lightnessVal As Single = LightnessTrackBar.Value / 100
        Dim brightnessVal As Single = BrightnessTrackBar.Value / 200
        Dim contrastVal As Single = ContrastTrackBar.Value / 200

        Dim lastPicture As Bitmap = ImageProcessor.AdjustHSLBC(currentPicture, hueVal, saturationVal, lightnessVal, brightnessVal, contrastVal)

        Dim previousPicture As Image = GradientPictureBox.Image
        GradientPictureBox.Image = lastPicture
        ' The replaced image is disposed only if it is neither the base bitmap nor the new result,
        ' because later renders still read the base.
        If previousPicture IsNot Nothing AndAlso previousPicture IsNot currentPicture AndAlso previousPicture IsNot lastPicture Then
            previousPicture.Dispose()
        End If

        ' The gradient is rebuilt from the rendered bitmap, and its name and category are copied
        ' from the original.
        temporaryGradient = New RMXGEN_Gradient(lastPicture, 0) With {
            .Name = originalGradient.Name,
            .Category = originalGradient.Category,
            .Type = RMXGEN_Gradient.RMXGEN_GradientType.Imported
        }

        ' The parent is told to redraw its preview after temporaryGradient has been replaced.
        parentGradientForm.RefreshPreview()

    End Sub

    Private Sub HueNumericUpDown_ValueChanged(sender As Object, e As EventArgs) Handles HueNumericUpDown.ValueChanged
        ' This runs when a trackbar handler mirrored its value here; the trackbar already holds
        ' it.
        If sliderChanging Then
            Return
        End If
        ' When the user typed the value, setting the trackbar fires its handler, which performs
        ' the render.
        HueTrackBar.Value = HueNumericUpDown.Value
    End Sub

    Private Sub SaturationNumericUpDown_ValueChanged(sender As Object, e As EventArgs) Handles SaturationNumericUpDown.ValueChanged
        If sliderChanging Then
            Return
        End If
        SaturationTrackBar.Value = SaturationNumericUpDown.Value
    End Sub

    Private Sub LightnessNumericUpDown_ValueChanged(sender As Object, e As EventArgs) Handles LightnessNumericUpDown.ValueChanged
        If sliderChanging Then
            Return
        End If
        LightnessTrackBar.Value = LightnessNumericUpDown.Value
    End Sub

    Private Sub BrightnessNumericUpDown_ValueChanged(sender As Object, e As EventArgs) Handles BrightnessNumericUpDown.ValueChanged
        If sliderChanging Then
            Return
        End If
        BrightnessTrackBar.Value = BrightnessNumericUpDown.Value
    End Sub

    Private Sub ContrastNumericUpDown_ValueChanged(sender As Object, e As EventArgs) Handles ContrastNumericUpDown.ValueChanged
        If sliderChanging Then
            Return
        End If
        ContrastTrackBar.Value = ContrastNumericUpDown.Value
    End Sub

    Private Sub ResetHueButton_Click(sender As Object, e As EventArgs) Handles ResetHueButton.Click
        ' The reset goes through the trackbar, so its handler syncs the NumericUpDown and
        ' re-renders.
        HueTrackBar.Value = 0
    End Sub

    Private Sub ResetSaturationButton_Click(sender As Object, e As EventArgs) Handles ResetSaturationButton.Click
        SaturationTrackBar.Value = 0
    End Sub

    Private Sub ResetLightnessButton_Click(sender As Object, e As EventArgs) Handles ResetLightnessButton.Click
        LightnessTrackBar.Value = 0
    End Sub

    Private Sub ResetBrightnessButton_Click(sender As Object, e As EventArgs) Handles ResetBrightnessButton.Click
        BrightnessTrackBar.Value = 0
    End Sub

    Private Sub ResetContrastButton_Click(sender As Object, e As EventArgs) Handles ResetContrastButton.Click
        ContrastTrackBar.Value = 0
    End Sub

    Private Sub DiscardChangesButton_Click(sender As Object, e As EventArgs) Handles DiscardChangesButton.Click
        ' This is the same frozen batch reset as in RefreshWithNewGradient, but it keeps the
        ' current base picture.
        freezeUpdate = True

        HueNumericUpDown.Value = 0
        SaturationNumericUpDown.Value = 0
        LightnessNumericUpDown.Value = 0
        BrightnessNumericUpDown.Value = 0
        ContrastNumericUpDown.Value = 0

        freezeUpdate = False

        UpdateGradientFromHSLBC()
    End Sub


    Private Sub ApplyChangesButton_Click(sender As Object, e As EventArgs) Handles ApplyChangesButton.Click
        ' The parent performs the apply; this form only exposes temporaryGradient.
        parentGradientForm.UpdateManualGradient()
    End Sub

    Private Sub SwitchGradientModeButton_Click(sender As Object, e As EventArgs) Handles SwitchGradientModeButton.Click
        Logger.DebugStartHandler("DatabaseGradientManualForm.SwitchGradientModeButton_Click()", False)

        ' Int truncates toward negative infinity, so 2.7 becomes 2; SwitchGradientMode truncates
        ' the same way.
        Dim toleranceRatioInt As Integer = Int(SwitchToleranceNumericUpDown.Value)

        Dim bytesWord As String

        If toleranceRatioInt = 1 Then
            bytesWord = "byte"
        Else
            bytesWord = "bytes"
        End If

        ' -----------------------------------------------------------------------
        ' Create the temporary gradient to evaluate the final number of anchors
        ' -----------------------------------------------------------------------

        Dim temporaryGradient As RMXGEN_Gradient = Me.temporaryGradient.Clone
        ' This local shadows the field and holds a clone, so this trial conversion only counts
        ' anchors and leaves the field untouched.
        temporaryGradient.SwitchToGeneratedType(toleranceRatioInt)

        Dim finalAnchorsNumber = temporaryGradient.Data.Count

        temporaryGradient = Nothing

        Dim messageString As String

        ' ApplyChangesButton.Enabled mirrors HasGradientBeenModified, so the extra warning appears
        ' only when slider edits are nonzero.
        If ApplyChangesButton.Enabled Then
            messageString = "By converting the gradient mode, you'll be able to alter the specific color " +
            "points, but you will lose the ability to directly edit the hue, saturation, etc. " +
            $"The current level of tolerance will provide {finalAnchorsNumber} anchor points with " +
            $"a color loss of ±{toleranceRatioInt} {bytesWord} on RGB components. " +
            $"Any changes you've made to the gradient until now will be applied. Are you sure you want to continue?"
        Else
            messageString = "By converting the gradient mode, you'll be able to alter the specific color " +
            "points, but you will lose the ability to directly edit the hue, saturation, etc. " +
            $"The current level of tolerance will provide {finalAnchorsNumber} anchor points with " +
            $"a color loss of ±{toleranceRatioInt} {bytesWord} on RGB components. " +
            $"Are you sure you want to continue?"
        End If

        Dim messageResult As DialogResult

        messageResult = MessageBox.Show(messageString, "Switch gradient mode?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)

        ' Any answer other than Yes leaves the gradient in its current mode.
        If messageResult = DialogResult.Yes Then
            SwitchGradientMode()
        End If

        Logger.DebugEndHandler("DatabaseGradientManualForm.SwitchGradientModeButton_Click()", False)
    End Sub

    Private Sub SwitchGradientMode()

        Dim toleranceRatioInt As Integer = Int(SwitchToleranceNumericUpDown.Value)

        ' -----------------------------------------------------------------------
        ' Effectively update the current temporary gradient
        ' All changes should have already been applied by pressing "apply changes"
        ' -----------------------------------------------------------------------

        temporaryGradient.SwitchToGeneratedType(toleranceRatioInt)

        ' The field itself was converted in place just above, so the parent receives the generated
        ' gradient before its option window is refreshed.
        parentGradientForm.UpdateManualGradient()

        parentGradientForm.RefreshOptionWindow()
    End Sub

End Class
