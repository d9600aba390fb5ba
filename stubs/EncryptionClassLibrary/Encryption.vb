' Stands in for EncryptionClassLibrary.Encryption (Hash, Data): hashing of text through the BCL's hash providers.
Imports System.Security.Cryptography

Namespace Encryption

    Public Class Data
        Friend Bytes As Byte()

        Public Sub New(ByVal text As String)
            Bytes = System.Text.Encoding.UTF8.GetBytes(text)
        End Sub

        Public Sub New(ByVal b As Byte())
            Bytes = b
        End Sub

        Public ReadOnly Property Hex() As String
            Get
                Return BitConverter.ToString(Bytes).Replace("-", "").ToLowerInvariant()
            End Get
        End Property
    End Class

    Public Class Hash
        ''' <summary>
        ''' This stub offers only MD5, unlike the library's Provider enum, which also lists CRC32
        ''' and the SHA hashes.
        ''' </summary>
        Public Enum Provider
            MD5
        End Enum

        Private ReadOnly m_Provider As Provider

        Public Sub New(ByVal p As Provider)
            m_Provider = p
        End Sub

        Public Function Calculate(ByVal d As Data) As Data
            Using h As HashAlgorithm = HashAlgorithm.Create(m_Provider.ToString())
                Return New Data(h.ComputeHash(d.Bytes))
            End Using
        End Function
    End Class

End Namespace
