''' <summary>
''' An opaque RGB color, as stored in the gradients and the mask colors.
''' </summary>
Public Class RMXGEN_Color
    Implements ICloneable

    ''' <summary>
    ''' Byte properties keep each channel in 0 to 255. No alpha is stored, so ToColor always returns
    ''' an opaque colour.
    ''' </summary>
    Public Property R As Byte
    Public Property G As Byte
    Public Property B As Byte

    Public Sub New()
    End Sub

    ''' <summary>
    ''' The Color's alpha is dropped and only R, G and B are kept.
    ''' </summary>
    Public Sub New(ByVal color As Color)
        Me.New(color.R, color.G, color.B)
    End Sub

    Public Sub New(ByVal r As Byte, ByVal g As Byte, ByVal b As Byte)
        Me.R = r
        Me.G = g
        Me.B = b
    End Sub

    Public Function ToColor() As Color
        Return Color.FromArgb(255, R, G, B)
    End Function

    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return New RMXGEN_Color(R, G, B)
    End Function

    Public Overrides Function Equals(obj As Object) As Boolean
        Dim other As RMXGEN_Color = TryCast(obj, RMXGEN_Color)
        Return other IsNot Nothing AndAlso other.R = R AndAlso other.G = G AndAlso other.B = B
    End Function

    Public Overrides Function GetHashCode() As Integer
        ' Packs the channels as 0xRRGGBB, so two colours get the same hash only when Equals holds;
        ' (1, 2, 3) gives 65536 + 512 + 3 = 66051.
        Return (CInt(R) << 16) Or (CInt(G) << 8) Or B
    End Function
End Class
