''' <summary>
''' Skipjack, the published 64-bit block cipher with an 80-bit key (SKIPJACK and KEA Algorithm
''' Specifications, version 2.0, 1998), which the locks use for credentials and PINs. The key is
''' the 10 bytes of key() from keyOfs; the 8 bytes of block() from blockOfs are changed in place.
''' </summary>
Friend Module skipjackCipher
    Private ReadOnly F As Byte() = {
        &HA3, &HD7, &H9, &H83, &HF8, &H48, &HF6, &HF4, &HB3, &H21, &H15, &H78, &H99, &HB1, &HAF, &HF9,
        &HE7, &H2D, &H4D, &H8A, &HCE, &H4C, &HCA, &H2E, &H52, &H95, &HD9, &H1E, &H4E, &H38, &H44, &H28,
        &HA, &HDF, &H2, &HA0, &H17, &HF1, &H60, &H68, &H12, &HB7, &H7A, &HC3, &HE9, &HFA, &H3D, &H53,
        &H96, &H84, &H6B, &HBA, &HF2, &H63, &H9A, &H19, &H7C, &HAE, &HE5, &HF5, &HF7, &H16, &H6A, &HA2,
        &H39, &HB6, &H7B, &HF, &HC1, &H93, &H81, &H1B, &HEE, &HB4, &H1A, &HEA, &HD0, &H91, &H2F, &HB8,
        &H55, &HB9, &HDA, &H85, &H3F, &H41, &HBF, &HE0, &H5A, &H58, &H80, &H5F, &H66, &HB, &HD8, &H90,
        &H35, &HD5, &HC0, &HA7, &H33, &H6, &H65, &H69, &H45, &H0, &H94, &H56, &H6D, &H98, &H9B, &H76,
        &H97, &HFC, &HB2, &HC2, &HB0, &HFE, &HDB, &H20, &HE1, &HEB, &HD6, &HE4, &HDD, &H47, &H4A, &H1D,
        &H42, &HED, &H9E, &H6E, &H49, &H3C, &HCD, &H43, &H27, &HD2, &H7, &HD4, &HDE, &HC7, &H67, &H18,
        &H89, &HCB, &H30, &H1F, &H8D, &HC6, &H8F, &HAA, &HC8, &H74, &HDC, &HC9, &H5D, &H5C, &H31, &HA4,
        &H70, &H88, &H61, &H2C, &H9F, &HD, &H2B, &H87, &H50, &H82, &H54, &H64, &H26, &H7D, &H3, &H40,
        &H34, &H4B, &H1C, &H73, &HD1, &HC4, &HFD, &H3B, &HCC, &HFB, &H7F, &HAB, &HE6, &H3E, &H5B, &HA5,
        &HAD, &H4, &H23, &H9C, &H14, &H51, &H22, &HF0, &H29, &H79, &H71, &H7E, &HFF, &H8C, &HE, &HE2,
        &HC, &HEF, &HBC, &H72, &H75, &H6F, &H37, &HA1, &HEC, &HD3, &H8E, &H62, &H8B, &H86, &H10, &HE8,
        &H8, &H77, &H11, &HBE, &H92, &H4F, &H24, &HC5, &H32, &H36, &H9D, &HCF, &HF3, &HA6, &HBB, &HAC,
        &H5E, &H6C, &HA9, &H13, &H57, &H25, &HB5, &HE3, &HBD, &HA8, &H3A, &H1, &H5, &H59, &H2A, &H46}

    ''' <summary>The keyed permutation G of round k (0-based) on one 16-bit word.</summary>
    Private Function G(w As Integer, k As Integer, key As Byte(), ofs As Integer) As Integer
        Dim g1 As Integer = w >> 8, g2 As Integer = w And &HFF
        Dim g3 As Integer = F(g2 Xor key(ofs + (4 * k) Mod 10)) Xor g1
        Dim g4 As Integer = F(g3 Xor key(ofs + (4 * k + 1) Mod 10)) Xor g2
        Dim g5 As Integer = F(g4 Xor key(ofs + (4 * k + 2) Mod 10)) Xor g3
        Dim g6 As Integer = F(g5 Xor key(ofs + (4 * k + 3) Mod 10)) Xor g4
        Return (g5 << 8) Or g6
    End Function

    Private Function Ginv(w As Integer, k As Integer, key As Byte(), ofs As Integer) As Integer
        Dim g5 As Integer = w >> 8, g6 As Integer = w And &HFF
        Dim g4 As Integer = F(g5 Xor key(ofs + (4 * k + 3) Mod 10)) Xor g6
        Dim g3 As Integer = F(g4 Xor key(ofs + (4 * k + 2) Mod 10)) Xor g5
        Dim g2 As Integer = F(g3 Xor key(ofs + (4 * k + 1) Mod 10)) Xor g4
        Dim g1 As Integer = F(g2 Xor key(ofs + (4 * k) Mod 10)) Xor g3
        Return (g1 << 8) Or g2
    End Function

    Private Function words(b As Byte(), o As Integer) As Integer()
        Return {b(o) * 256 + b(o + 1), b(o + 2) * 256 + b(o + 3), b(o + 4) * 256 + b(o + 5), b(o + 6) * 256 + b(o + 7)}
    End Function

    Private Sub store(w As Integer(), b As Byte(), o As Integer)
        For i As Integer = 0 To 3
            b(o + 2 * i) = CByte(w(i) >> 8)
            b(o + 2 * i + 1) = CByte(w(i) And &HFF)
        Next
    End Sub

    Public Sub skipjack_encrypt(block As Byte(), blockOfs As Integer, key As Byte(), Optional keyOfs As Integer = 0)
        Dim w As Integer() = words(block, blockOfs)
        For k As Integer = 0 To 31
            Dim counter As Integer = k + 1
            Dim gw As Integer = G(w(0), k, key, keyOfs)
            If k < 8 OrElse (k >= 16 AndAlso k < 24) Then
                ' Rule A
                w = {gw Xor w(3) Xor counter, gw, w(1), w(2)}
            Else
                ' Rule B
                w = {w(3), gw, w(0) Xor w(1) Xor counter, w(2)}
            End If
        Next
        store(w, block, blockOfs)
    End Sub

    Public Sub skipjack_decrypt(block As Byte(), blockOfs As Integer, key As Byte(), Optional keyOfs As Integer = 0)
        Dim w As Integer() = words(block, blockOfs)
        For k As Integer = 31 To 0 Step -1
            Dim counter As Integer = k + 1
            Dim gi As Integer = Ginv(w(1), k, key, keyOfs)
            If k < 8 OrElse (k >= 16 AndAlso k < 24) Then
                w = {gi, w(2), w(3), w(0) Xor w(1) Xor counter}
            Else
                w = {gi, gi Xor w(2) Xor counter, w(3), w(0)}
            End If
        Next
        store(w, block, blockOfs)
    End Sub
End Module
