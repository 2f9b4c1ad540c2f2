''' <summary>
''' Holds one eight-bit token and exposes its fields: bit 7 is direction, bit 6 is error, bits 4-5
''' are protocol level and bits 0-3 are the command ID. The array-typed properties copy bits into a
''' fresh array on read, so changing a returned array leaves the token unchanged until it is
''' assigned back.
''' </summary>
Public Class TokenSection
    Private bits As New System.Collections.BitArray(8)

    Public Sub New()

    End Sub

    Public Property Direction() As Boolean
        Get
            Return Me.bits.Item(7)
        End Get
        Set(ByVal value As Boolean)
            Me.bits.Set(7, value)
        End Set
    End Property

    Public Property ErrorBit() As Boolean
        Get
            Return Me.bits.Item(6)
        End Get
        Set(ByVal value As Boolean)
            Me.bits.Set(6, value)
        End Set
    End Property

    Public Property ProtocolLevel() As System.Collections.BitArray
        Get
            Dim arr As New System.Collections.BitArray(2)
            arr(1) = Me.bits(5)
            arr(0) = Me.bits(4)
            Return arr
        End Get
        Set(ByVal value As System.Collections.BitArray)
            ' An array of any other length is ignored without error, leaving the stored bits as
            ' they were.
            If value.Length = 2 Then
                Me.bits(5) = value(1)
                Me.bits(4) = value(0)
            End If
        End Set
    End Property

    Public Property CommandID() As System.Collections.BitArray
        Get
            Dim commandBits As New System.Collections.BitArray(4)
            commandBits(3) = Me.bits.Item(3)
            commandBits(2) = Me.bits.Item(2)
            commandBits(1) = Me.bits.Item(1)
            commandBits(0) = Me.bits.Item(0)
            Return commandBits
        End Get
        Set(ByVal value As System.Collections.BitArray)
            If value.Length = 4 Then
                Me.bits.Set(3, value(3))
                Me.bits.Set(2, value(2))
                Me.bits.Set(1, value(1))
                Me.bits.Set(0, value(0))
            End If
        End Set
    End Property

    Public Function toByte()
        Dim o(1) As Byte
        ' Direction true with command bits 0 and 2 set gives 0x80 + 0x05 = 0x85.
        Me.bits.CopyTo(o, 0)
        Return o(0)
    End Function

End Class
