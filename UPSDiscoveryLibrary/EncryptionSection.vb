''' <summary>
''' Holds authentication, encryption and key-length flags and packs them into a single byte.
''' Authentication and Encryption each keep a two-bit array whose upper bit is the flag. The key
''' length keeps four bits. toByte lays these out from the least significant bit upward: bits 0-1
''' authentication, 2-3 encryption, 4-7 key length. The one-byte key is stored alongside but is not
''' part of the packed byte.
''' </summary>
Public Class EncryptionSection
    Private Structure EncryptionSection_t
        Public Authentication As System.Collections.BitArray
        Public Encryption As System.Collections.BitArray
        Public EncryptionKeyLength As System.Collections.BitArray
        Public EncryptionKey() As Byte
    End Structure
    Private data As EncryptionSection_t

    Public Property Authentication() As Boolean
        Get
            Return Me.data.Authentication(1)
        End Get
        Set(ByVal value As Boolean)
            ' Rebuilding the array clears bit 0, so after any set only bit 1 can be true.
            Me.data.Authentication = New System.Collections.BitArray(2)
            Me.data.Authentication.Set(1, value)
        End Set
    End Property

    Public Property Encryption() As Boolean
        Get
            Return data.Encryption(1)
        End Get
        Set(ByVal value As Boolean)
            Me.data.Encryption = New System.Collections.BitArray(2)
            Me.data.Encryption.Set(1, value)
        End Set
    End Property

    Public Property EncryptionKeyLength() As Short
        Get
            Dim keyLength As Short = 0
            For i As Integer = 0 To 3
                If Me.data.EncryptionKeyLength(i) Then keyLength = keyLength Or CShort(1 << i)
            Next
            Return keyLength
        End Get
        Set(ByVal value As Short)
            ' Only the low four bits are kept: setting 10 stores bits 3 and 1 and reads back 10,
            ' while setting 18 reads back 2.
            Me.data.EncryptionKeyLength = New System.Collections.BitArray(4)
            If value And 8 Then Me.data.EncryptionKeyLength.Set(3, True)
            If value And 4 Then Me.data.EncryptionKeyLength.Set(2, True)
            If value And 2 Then Me.data.EncryptionKeyLength.Set(1, True)
            If value And 1 Then Me.data.EncryptionKeyLength.Set(0, True)
        End Set
    End Property

    Public Property EncryptionKey() As Byte
        Get
            Return data.EncryptionKey(0)
        End Get
        Set(ByVal value As Byte)
            Me.data.EncryptionKey(0) = value
        End Set
    End Property

    Public Sub New()
        Me.data.Authentication = New System.Collections.BitArray(2)
        Me.data.Encryption = New System.Collections.BitArray(2)
        Me.data.EncryptionKeyLength = New System.Collections.BitArray(4)
        ' A single-element array, so EncryptionKey has an index 0 to read and write.
        Me.data.EncryptionKey = New Byte(0) {}
    End Sub

    Public Function toByte() As Byte
        Dim outb(0) As Byte, tmp As New System.Collections.BitArray(8)
        tmp.Item(0) = Me.data.Authentication(0)
        tmp.Item(1) = Me.data.Authentication(1)
        tmp.Item(2) = Me.data.Encryption(0)
        tmp.Item(3) = Me.data.Encryption(1)
        tmp.Item(4) = Me.data.EncryptionKeyLength(0)
        tmp.Item(5) = Me.data.EncryptionKeyLength(1)
        tmp.Item(6) = Me.data.EncryptionKeyLength(2)
        tmp.Item(7) = Me.data.EncryptionKeyLength(3)
        ' BitArray.CopyTo fills from the least significant bit, so both flags true with key length
        ' 10 gives 0x02 + 0x08 + 0xA0 = 0xAA.
        tmp.CopyTo(outb, 0)
        Return outb(0)
    End Function

End Class
