' Holds a signed Exif rational as a 32-bit numerator and denominator read from eight bytes, and
' gives it as a rounded double or as text.
Imports System

Friend NotInheritable Class ValorExifRational

    Private _num As Int32
    Private _denom As Int32

    Public ReadOnly Property Numerador As Int32
        Get
            Return _num
        End Get
    End Property

    Public ReadOnly Property Denominador As Int32
        Get
            Return _denom
        End Get
    End Property

    Sub New(numeroInt64 As Int64)
        Me.New(BitConverter.GetBytes(numeroInt64))

    End Sub

    Sub New(bytes As Byte())
        ' Fraction is represented as two 32-bit integers  
        Dim num(3) As Byte
        Dim denom(3) As Byte
        ' The first four bytes give the numerator and the next four the denominator, in the
        ' machine's byte order; fewer than eight bytes makes Array.Copy throw. For example, bytes
        ' 1,0,0,0,2,0,0,0 on a little-endian machine give 1/2.
        Array.Copy(bytes, 0, num, 0, 4)
        Array.Copy(bytes, 4, denom, 0, 4)
        _num = BitConverter.ToInt32(num, 0)
        _denom = BitConverter.ToInt32(denom, 0)
    End Sub

    Public Function ToDouble() As Double

        ' Rounds to two decimals, so 1/3 gives 0.33; a zero denominator yields infinity or NaN
        ' rather than an exception.
        Return Math.Round(
            Convert.ToDouble(_num) / Convert.ToDouble(_denom), 2
            )

    End Function

    Public Overloads Function ToString(separator As String) As String
        Return _num.ToString() & separator & _denom.ToString()
    End Function

    Public Overrides Function ToString() As String
        Return Me.ToString("/")
    End Function

End Class
