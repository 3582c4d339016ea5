' Unsigned counterpart of ValorExifRational: reads an Exif rational as two unsigned 32-bit values
' from eight bytes and gives it as a rounded double or as text.
Imports System

Friend NotInheritable Class ValorExifURational

    Private _num As UInt32
    Private _denom As UInt32

    Public ReadOnly Property Numerador As UInt32
        Get
            Return _num
        End Get
    End Property

    Public ReadOnly Property Denominador As UInt32
        Get
            Return _denom
        End Get
    End Property
    Sub New(numeroUInt64 As UInt64)
        Me.New(BitConverter.GetBytes(numeroUInt64))

    End Sub

    Sub New(bytes As Byte())
        ' Fraction is represented as two 32-bit integers  
        Dim num(3) As Byte
        Dim denom(3) As Byte
        ' The numerator comes from the first four bytes and the denominator from the next four, in
        ' the machine's byte order; fewer than eight bytes throws.
        Array.Copy(bytes, 0, num, 0, 4)
        Array.Copy(bytes, 4, denom, 0, 4)
        _num = BitConverter.ToUInt32(num, 0)
        _denom = BitConverter.ToUInt32(denom, 0)
    End Sub

    Public Function ToDouble() As Double

        ' Both values are converted to double before dividing, so 1/4 gives 0.25 with no integer
        ' truncation; a zero denominator gives infinity or NaN.
        Return Math.Round(
            Convert.ToDouble(_num) / Convert.ToDouble(_denom), 2
            )

    End Function

    Public Overrides Function ToString() As String
        Return Me.ToString("/")
    End Function

    Public Overloads Function ToString(separator As String) As String
        Return _num.ToString() & separator & _denom.ToString()
    End Function
End Class
