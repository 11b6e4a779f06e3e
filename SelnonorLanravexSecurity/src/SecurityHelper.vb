''' <summary>
''' Encodes text as three-digit decimal groups and decodes it back, and XORs text with a repeating
''' key; applying funHash twice with one key restores the input.
''' </summary>
Public Class SecurityHelper

    Public Shared Function funEncode(ByVal Sifre) As String
        Dim Inc As Integer
        Dim Key As String
        Dim Yarim As String
        Dim Uzunluk As Integer
        Dim Kalan As String

        funEncode = ""

        Uzunluk = Len(Sifre)
        Yarim = Val(Uzunluk / 2)
        Kalan = Uzunluk Mod 2

        ' The first group is the code of the first character of half the length, so "ab" starts
        ' with 049.
        If Asc(Yarim) < 100 Then
            Key = "0" + CStr(Asc(Yarim))
        Else
            Key = CStr(Asc(Yarim))
        End If

        For Inc = 1 To Uzunluk
            ' Each code plus its position is padded to three digits, so "ab" encodes to
            ' 049098100048.
            If Asc(Mid(Sifre, Inc, 1)) + Inc < 100 Then
                Key = Key + "0" + CStr(Asc(Mid(Sifre, Inc, 1)) + Inc)
            Else
                Key = Key + CStr(Asc(Mid(Sifre, Inc, 1)) + Inc)
            End If
        Next Inc

        If Asc(Kalan) < 100 Then
            Key = Key + "0" + CStr(Asc(Kalan))
        Else
            Key = Key + CStr(Asc(Kalan))
        End If

        funEncode = Key
    End Function

    Public Shared Function funDecode(ByVal Sifre) As String
        Dim Inc As Integer

        On Error GoTo Hata

        funDecode = ""
        Dim Yarim As String
        Yarim = Chr(CInt(Left(Sifre, 3)))
        Dim Kalan As String
        Kalan = Chr(CInt(Right(Sifre, 3)))
        Dim Uzunluk As Integer
        Uzunluk = CDbl(Yarim) * 2 + CDbl(Kalan)
        ' The group at Inc is character (Inc-1)/3, and subtracting that undoes the position
        ' offset.
        For Inc = 4 To Uzunluk * 3 + 3 Step 3
            funDecode = funDecode & Chr(Val(Mid(Sifre, Inc, 3)) - (Inc - 1) / 3)
        Next
        Exit Function

Hata:
        funDecode = ""
        Exit Function
    End Function

    Public Shared Function funHash(ByVal CodeKey As String, ByVal DataIn As String) As String
        Dim i As Long, DataAsc As Integer, KeyAsc As Integer

        funHash = ""
        For i = 1 To Len(DataIn)
            DataAsc = Asc(Mid$(DataIn, i, 1))
            ' The key index starts at the key's second character and wraps, and an empty key makes
            ' Mod divide by zero.
            KeyAsc = Asc(Mid$(CodeKey, i Mod Len(CodeKey) + 1, 1))
            funHash = funHash & Chr(DataAsc Xor KeyAsc)
        Next i

    End Function
End Class
