' Stand-in for the encryption library that Utils.Decrypt calls (see README): Encryption.Data and
' Encryption.Symmetric with only the members Utils.vb uses, written from those calls alone over
' System.Security.Cryptography's Rijndael.
Imports System.Security.Cryptography
Imports System.Text

Namespace Encryption
    Public Class Data
        Public Property Bytes As Byte() = New Byte() {}

        Public Sub New()
        End Sub

        Public Sub New(ByVal text As String)
            Me.Text = text
        End Sub

        Public Property Text As String
            Get
                Return Encoding.UTF8.GetString(Bytes)
            End Get
            Set(ByVal value As String)
                Bytes = Encoding.UTF8.GetBytes(value)
            End Set
        End Property

        Public Property Base64 As String
            Get
                Return Convert.ToBase64String(Bytes)
            End Get
            Set(ByVal value As String)
                Bytes = Convert.FromBase64String(value)
            End Set
        End Property
    End Class

    Public Class Symmetric
        Public Enum Provider
            Rijndael
        End Enum

        Public Property Key As Data

        Public Sub New(ByVal algorithm As Provider, ByVal useDefaultInitializationVector As Boolean)
        End Sub

        Public Function Decrypt(ByVal encrypted As Data, ByVal iv As Data) As Data
            Using cipher As New RijndaelManaged()
                Using decryptor As ICryptoTransform = cipher.CreateDecryptor(Key.Bytes, iv.Bytes)
                    Return New Data() With {.Bytes = decryptor.TransformFinalBlock(encrypted.Bytes, 0, encrypted.Bytes.Length)}
                End Using
            End Using
        End Function
    End Class
End Namespace
