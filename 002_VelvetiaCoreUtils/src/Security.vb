' Builds random passwords from a fixed 62-character alphabet using a cryptographic generator. Each
' character's index comes from NextIndex, which rejects biased draws so every alphabet position is
' equally likely.
Imports System.Security.Cryptography

''' <summary>
''' Security Methods
''' </summary>
Public Class Security
  ''' <summary>
  ''' Generates Random Password
  ''' </summary>
  ''' <param name="length">Password Length</param>
  ''' <returns>Random password</returns>
  Public Shared Function GeneratePassword(ByVal length As Integer) As String
    Dim password As String = String.Empty
    'Define the characters that compose the password randomly.
    Dim strAllCharacters As String = "ABCDEFGHIJKLMNOPQRSTUVXZWYabcdefghijklmnopqrstuvxzwy0123456789"
    Dim intCharacterCount As Integer = strAllCharacters.Length
    Using objRandom As New RNGCryptoServiceProvider
      ' A length of zero or less skips the loop and returns an empty string.
      For counter As Integer = 1 To length
        password = password & _
         strAllCharacters.Substring(NextIndex(objRandom, intCharacterCount), 1)
      Next
    End Using
    Return password
  End Function

  Private Shared Function NextIndex(ByVal rng As RandomNumberGenerator, ByVal maxValue As Integer) As Integer
    Dim bytes(3) As Byte
    Dim value As UInteger
    ' Limit is the largest multiple of maxValue that fits. For 62, 4294967295 Mod 62 is 3, so
    ' limit is 4294967292, and the four values above it are redrawn.
    Dim limit As UInteger = UInteger.MaxValue - (UInteger.MaxValue Mod CUInt(maxValue))
    Do
      rng.GetBytes(bytes)
      value = BitConverter.ToUInt32(bytes, 0)
    Loop While value >= limit
    ' The result is always between 0 and maxValue minus 1.
    Return CInt(value Mod CUInt(maxValue))
  End Function

End Class
