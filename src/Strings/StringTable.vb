' Holds text as one byte table that a shared constructor rewrites in place once, then serves it as
' 45 numbered strings, each a fixed slice decoded as UTF-8 on first request. Each getter passes
' its cache slot, byte offset and byte count to DecodeString, which builds the string, stores it
' in CachedStrings and returns it; later calls get the stored value through If's null coalescing.
' Slices lie end to end in getter order, so each offset is the previous offset plus its count.
' Both arrays are shared and writable within the assembly, so every caller sees the same results.
Imports System.Runtime.InteropServices
Imports System.Text


Namespace Strings
<StructLayout(LayoutKind.Auto, CharSet:=CharSet.Auto)> _
Friend Class StringTable
  ''' <summary>
  ''' Upper bound 44 gives 45 slots, indexed 0 to 44, one per getter; a slot stays Nothing until
  ''' first decoded, which is what makes If fall through to DecodeString.
  ''' </summary>
  Friend Shared CachedStrings As String() = New String(44) {}
  ''' <summary>
  ''' These bytes are not yet the UTF-8 text: the shared constructor rewrites them in place before
  ''' any getter reads them, and the getters' offsets refer to positions in this array.
  ''' </summary>
  Friend Shared EncodedBytes As Byte() = New Byte() {128, 131, 208, 145, 152, 134, 140, 133, 218, 155, 150, 136, 138, 137, 214, 192, 201, 212, 205, 203, 221, 218, 146, 207, 215, 192, 223, 196, 196, 212, 209, 198, 164, 239, 228, 229, 221, 231, 237, 255, 231, 231, 160, 199, 239, 235, 225, 246, 186, 215, 247, 250, 255, 235, 245, 242, 252, 224, 190, 248, 248, 254, 177, 229, 152, 132, 143, 155, 143, 130, 136, 140, 150, 130, 197, 196, 150, 149, 139, 130, 136, 154, 149, 159, 151, 147, 153, 216, 215, 146, 128, 129, 146, 150, 128, 148, 239, 129, 156, 139, 238, 152, 163, 191, 174, 167, 147, 169, 167, 181, 161, 161, 250, 157, 177, 181, 187, 172, 237, 238, 147, 230, 135, 226, 227, 227, 135, 147, 18, 28, 28, 126, 107, 125, 31, 24, 22, 98, 19, 21, 23, 96, 23, 97, 8, 15, 9, 126, 13, 50, 54, 115, 93, 19, 92, 88, 85, 82, 90, 70, 111, 43, 110, 102, 123, 97, 104, 35, 34, 76, 83, 79, 71, 87, 94, 37, 109, 114, 116, 117, 62, 109, 105, 115, 50, 122, 126, 49, 120, 120, 122, 56, 26, 7, 29, 26, 78, 2, 3, 9, 7, 77, 109, 107, 107, 109, 73, 72, 87, 86, 85, 84, 83, 82, 81, 80, 95, 94, 93, 92, 91, 90, 89, 88, 103, 102, 101, 100, 99, 98, 97, 96, 111, 110, 109, 108, 107, 106, 105, 104, 119, 118, 117, 116, 115, 114, 113, 112, 127, 126, 125, 124, 123, 122, 121, 120, 135, 134, 133, 132, 131, 130, 161, 167, 130, 223, 128, 247, 195, 213, 132, 133, 198, 155, 181, 179, 147, 146, 145, 144, 159, 158, 157, 156, 155, 154, 153, 152, 167, 166, 165, 164, 163, 162, 161, 160, 175, 174, 173, 172, 171, 170, 169, 168, 183, 182, 181, 180, 179, 178, 177, 176, 191, 190, 189, 188, 187, 186, 185, 184, 199, 198, 197, 196, 195, 194, 193, 192, 207, 206, 205, 204, 235, 237, 214, 209, 203, 202, 184, 169, 150, 158, 145, 171, 135, 187, 159, 159, 145, 187, 157, 155, 162, 254, 171, 255, 175, 252, 244, 244, 250, 246, 246, 249, 245, 233, 247, 143, 142, 153, 245, 184, 191, 232, 238, 191, 227, 225, 226, 229, 183, 177, 237, 224, 73, 29, 73, 26, 22, 22, 20, 24, 20, 27, 19, 15, 23, 104, 119, 107, 123, 107, 98, 124, 76, 77, 83, 79, 8, 19, 113, 82, 87, 83, 98, 80, 120, 57, 59, 59, 62, 47, 34, 35, 44, 35, 85, 113, 98, 102, 112, 96, 58, 81, 76, 91, 62, 80, 79, 83, 83, 67, 74, 49, 84, 118, 119, 126, 13, 25, 7, 28, 0, 11, 76, 30, 7, 23, 20, 8, 8, 0, 74, 69, 52, 20, 12, 28, 68, 95, 51, 46, 60, 50, 32, 43, 86, 39, 24, 0, 57, 107, 62, 44, 60, 60, 37, 34, 44, 99, 52, 51, 47, 38, 40, 101, 51, 40, 120, 60, 38, 47, 53, 47, 55, 55, 126, 113, 25, 57, 56, 44, 138, 230, 199, 205, 203, 195, 140, 239, 195, 192, 203, 198, 212, 200, 209, 203, 222, 155, 251, 214, 210, 208, 206, 145, 146, 254, 223, 213, 211, 219, 148, 246, 248, 228, 251, 250, 198, 238, 229, 255, 162, 192, 239, 237, 233, 245, 168, 165, 215, 244, 252, 252, 242, 191, 207, 243, 243, 227, 176, 220, 247, 229, 255, 240, 152, 203, 171, 134, 130, 128, 158, 205, 131, 141, 132, 193, 167, 146, 144, 138, 218, 175, 138, 152, 157, 148, 149, 147, 149, 211, 166, 148, 149, 131, 155, 135, 234, 136, 167, 165, 161, 189, 236, 170, 173, 183, 224, 180, 182, 163, 165, 177, 191, 191, 246, 249, 254, 241, 242, 243, 242, 134, 160, 181, 183, 163, 177, 245, 96, 127, 106, 9, 97, 124, 98, 108, 114, 121, 0, 99, 71, 68, 79, 66, 72, 84, 77, 87, 90, 31, 79, 88, 70, 71, 89, 95, 81, 25, 20, 122, 89, 69, 73, 89, 84, 95, 64, 88, 81, 103, 119, 70, 96, 127, 46, 97, 109, 49, 85, 118, 122, 122, 112, 95, 121, 80, 127, 125, 121, 101, 89, 122, 14, 14, 4, 42, 28, 0, 31, 30, 42, 2, 9, 19, 37, 8, 8, 10, 8, 58, 13, 13, 17, 43, 14, 28, 17, 24, 25, 31, 17, 33, 17, 22, 9, 36, 36, 38, 60, 2, 35, 41, 39, 47, 1, 18, 40, 38, 52, 8, 59, 41, 51, 60, 44, 28, 51, 49, 61, 33, 24, 26, 19, 14, 11, 22, 255, 249, 250, 236, 224, 251, 243, 248, 241, 230, 242, 253, 245, 200, 194, 209, 205, 218, 202, 220, 226, 245, 232, 255, 146, 228, 223, 195, 218, 211, 232, 233, 186, 223, 225, 231, 250, 215, 213, 215, 193, 206, 196, 192, 197, 211, 205, 211, 223, 179, 251, 246, 243, 242, 253, 243, 246, 179, 178, 191, 201, 229, 241, 241, 152, 138, 159, 203, 199, 199, 156, 159, 139, 141, 131, 200, 198, 166, 167, 164, 190, 173, 189, 171, 170, 151, 153, 221, 155, 157, 131, 133, 151, 155, 152, 144, 174, 235, 190, 172, 188, 188, 165, 162, 172, 227, 175, 167, 230, 141, 144, 135, 250, 148, 171, 183, 191, 175, 166, 159, 149, 243, 163, 164, 166, 167, 187, 167, 94, 88, 8, 92, 94, 15, 88, 66, 2, 98, 85, 85, 73, 100, 101, 97, 26, 9, 8, 11, 8, 31, 83, 83, 94, 74, 30, 60, 60, 116, 91, 91, 126, 106, 107, 125, 46, 122, 127, 45, 99, 119, 32, 104, 104, 97, 107, 69, 112, 111, 122, 110, 113, 109, 112, 121, 60, 112, 127, 124, 54, 113, 123, 103, 74, 6, 7, 27, 11, 79, 13, 30, 17, 10, 19, 21, 7, 9, 7, 0, 84, 49, 44, 59, 94, 48, 15, 19, 19, 3, 10, 51, 49}
  ''' <summary>
  ''' Runs once, before the first access to any shared member, so the rewrite is complete before
  ''' DecodeString reads the table. XOR undoes itself, so running the loop a second time would
  ''' restore the stored bytes; it must not be repeated elsewhere.
  ''' </summary>
  Shared Sub New()
    For index As Integer = 0 To EncodedBytes.Length - 1
      ' Each byte is XORed with its own position and with 170, so equal stored bytes at different
      ' positions give different results. Operands widen to Integer, and past position 255 the
      ' result can exceed a byte; the And &HFF mask keeps the low eight bits so CByte does not
      ' overflow, e.g. position 300 contributes only its low byte, 44.
      EncodedBytes(index) = CByte((EncodedBytes(index) Xor index Xor 170) And &HFF)
    Next
  End Sub
  Public Shared Function GetString0() As String
    ' The first slice covers bytes 0 through 5; GetString1 then starts at 0 + 6 = 6 and GetString2
    ' at 6 + 6 = 12, the end-to-end pattern any added entry must continue.
    Return If(CachedStrings(0), DecodeString(0, 0, 6))
  End Function
  Public Shared Function GetString1() As String
    Return If(CachedStrings(1), DecodeString(1, 6, 6))
  End Function
  Public Shared Function GetString2() As String
    Return If(CachedStrings(2), DecodeString(2, 12, 1))
  End Function
  Public Shared Function GetString3() As String
    Return If(CachedStrings(3), DecodeString(3, 13, 9))
  End Function
  Public Shared Function GetString4() As String
    Return If(CachedStrings(4), DecodeString(4, 22, 10))
  End Function
  Public Shared Function GetString5() As String
    Return If(CachedStrings(5), DecodeString(5, 32, 4))
  End Function
  Public Shared Function GetString6() As String
    Return If(CachedStrings(6), DecodeString(6, 36, 26))
  End Function
  Public Shared Function GetString7() As String
    Return If(CachedStrings(7), DecodeString(7, 62, 13))
  End Function
  Public Shared Function GetString8() As String
    Return If(CachedStrings(8), DecodeString(8, 75, 13))
  End Function
  Public Shared Function GetString9() As String
    Return If(CachedStrings(9), DecodeString(9, 88, 9))
  End Function
  Public Shared Function GetString10() As String
    Return If(CachedStrings(10), DecodeString(10, 97, 9))
  End Function
  Public Shared Function GetString11() As String
    Return If(CachedStrings(11), DecodeString(11, 106, 12))
  End Function
  Public Shared Function GetString12() As String
    Return If(CachedStrings(12), DecodeString(12, 118, 31))
  End Function
  Public Shared Function GetString13() As String
    Return If(CachedStrings(13), DecodeString(13, 149, 53))
  End Function
  Public Shared Function GetString14() As String
    Return If(CachedStrings(14), DecodeString(14, 202, 62))
  End Function
  Public Shared Function GetString15() As String
    Return If(CachedStrings(15), DecodeString(15, 264, 7))
  End Function
  Public Shared Function GetString16() As String
    Return If(CachedStrings(16), DecodeString(16, 271, 3))
  End Function
  Public Shared Function GetString17() As String
    Return If(CachedStrings(17), DecodeString(17, 274, 60))
  End Function
  Public Shared Function GetString18() As String
    Return If(CachedStrings(18), DecodeString(18, 334, 19))
  End Function
  Public Shared Function GetString19() As String
    Return If(CachedStrings(19), DecodeString(19, 353, 14))
  End Function
  Public Shared Function GetString20() As String
    Return If(CachedStrings(20), DecodeString(20, 367, 30))
  End Function
  Public Shared Function GetString21() As String
    Return If(CachedStrings(21), DecodeString(21, 397, 6))
  End Function
  Public Shared Function GetString22() As String
    Return If(CachedStrings(22), DecodeString(22, 403, 7))
  End Function
  Public Shared Function GetString23() As String
    Return If(CachedStrings(23), DecodeString(23, 410, 7))
  End Function
  Public Shared Function GetString24() As String
    Return If(CachedStrings(24), DecodeString(24, 417, 2))
  End Function
  Public Shared Function GetString25() As String
    Return If(CachedStrings(25), DecodeString(25, 419, 2))
  End Function
  Public Shared Function GetString26() As String
    ' Longest slice, 207 bytes from offset 421; the next getter starts at 421 + 207 = 628.
    Return If(CachedStrings(26), DecodeString(26, 421, 207))
  End Function
  Public Shared Function GetString27() As String
    Return If(CachedStrings(27), DecodeString(27, 628, 43))
  End Function
  Public Shared Function GetString28() As String
    Return If(CachedStrings(28), DecodeString(28, 671, 10))
  End Function
  Public Shared Function GetString29() As String
    Return If(CachedStrings(29), DecodeString(29, 681, 6))
  End Function
  Public Shared Function GetString30() As String
    Return If(CachedStrings(30), DecodeString(30, 687, 3))
  End Function
  Public Shared Function GetString31() As String
    Return If(CachedStrings(31), DecodeString(31, 690, 12))
  End Function
  Public Shared Function GetString32() As String
    Return If(CachedStrings(32), DecodeString(32, 702, 19))
  End Function
  Public Shared Function GetString33() As String
    Return If(CachedStrings(33), DecodeString(33, 721, 20))
  End Function
  Public Shared Function GetString34() As String
    Return If(CachedStrings(34), DecodeString(34, 741, 21))
  End Function
  Public Shared Function GetString35() As String
    Return If(CachedStrings(35), DecodeString(35, 762, 37))
  End Function
  Public Shared Function GetString36() As String
    Return If(CachedStrings(36), DecodeString(36, 799, 1))
  End Function
  Public Shared Function GetString37() As String
    Return If(CachedStrings(37), DecodeString(37, 800, 1))
  End Function
  Public Shared Function GetString38() As String
    Return If(CachedStrings(38), DecodeString(38, 801, 7))
  End Function
  Public Shared Function GetString39() As String
    Return If(CachedStrings(39), DecodeString(39, 808, 9))
  End Function
  Public Shared Function GetString40() As String
    Return If(CachedStrings(40), DecodeString(40, 817, 28))
  End Function
  Public Shared Function GetString41() As String
    Return If(CachedStrings(41), DecodeString(41, 845, 7))
  End Function
  Public Shared Function GetString42() As String
    ' 852 + 125 = 977, where GetString43 starts, and 977 + 12 = 989, where GetString44 starts.
    Return If(CachedStrings(42), DecodeString(42, 852, 125))
  End Function
  Public Shared Function GetString43() As String
    Return If(CachedStrings(43), DecodeString(43, 977, 12))
  End Function
  Public Shared Function GetString44() As String
    ' A count of zero reads no bytes, so offset 989 only has to lie within the array bounds for
    ' GetString to accept it.
    Return If(CachedStrings(44), DecodeString(44, 989, 0))
  End Function
  ''' <summary>
  ''' Shared by all getters: index picks the cache slot and must equal the getter's number, while
  ''' offset and count pick bytes in EncodedBytes; a range past the array end makes GetString throw,
  ''' and nothing is cached.
  ''' </summary>
  Private Shared Function DecodeString(index As Integer, offset As Integer, count As Integer) As String
    ' Counts are bytes, not characters, so a slice with multibyte sequences yields a shorter
    ' string, and a boundary that split a sequence would decode to replacement characters rather
    ' than throw.
    Dim value As String = Encoding.UTF8.GetString(EncodedBytes, offset, count)
    ' Concurrent first calls may each decode and store a string, but both read the same bytes, so
    ' the stored value is equal either way.
    CachedStrings(index) = value
    Return value
  End Function

End Class
End Namespace
