Module Fnv1aHasher
    ''' <summary>
    ''' Calculates the 32-bit FNV-1a hash of a string.
    ''' </summary>
    ''' <param name="InputSource">String to hash</param>
    ''' <returns>unsigned int : Hash</returns>
    Friend Function ComputeHash(InputSource As String) As UInt32
        Dim hash As UInt32 = 2166136261UI
        ' Nothing hashes the same as an empty string.
        If InputSource IsNot Nothing Then
            For i As Integer = 0 To InputSource.Length - 1
                ' Hashes whole UTF-16 code units, not UTF-8 bytes. The product is taken in 64 bits
                ' and cut to 32, since a UInteger multiply that overflows throws.
                hash = CUInt(((CUInt(AscW(InputSource(i))) Xor hash) * 16777619UL) And &HFFFFFFFFUL)
            Next
        End If
        Return hash
    End Function
End Module
