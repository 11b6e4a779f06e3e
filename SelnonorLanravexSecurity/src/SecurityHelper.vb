Public Class SecurityHelper

    Public Shared Function funEncode(ByVal Sifre) As String
        Dim Inc As Integer
        Dim Key As String
        Dim X As String
        Dim Uzunluk As Integer
        Dim Hata As String

        funEncode = ""

        Uzunluk = Len(Sifre)
        X = Val(Uzunluk / 2)
        Hata = Uzunluk Mod 2

        If Asc(X) < 100 Then
            Key = "0" + CStr(Asc(X))
        Else
            Key = CStr(Asc(X))
        End If

        For Inc = 1 To Uzunluk
            If Asc(Mid(Sifre, Inc, 1)) + Inc < 100 Then
                Key = Key + "0" + CStr(Asc(Mid(Sifre, Inc, 1)) + Inc)
            Else
                Key = Key + CStr(Asc(Mid(Sifre, Inc, 1)) + Inc)
            End If
        Next Inc

        If Asc(Hata) < 100 Then
            Key = Key + "0" + CStr(Asc(Hata))
        Else
            Key = Key + CStr(Asc(Hata))
        End If

        funEncode = Key
    End Function

    Public Shared Function funDecode(ByVal Sifre) As String
        Dim Inc As Integer

        On Error GoTo Hata

        funDecode = ""
        Dim X As String
        X = Chr(CInt(Left(Sifre, 3)))
        Dim Hata As String
        Hata = Chr(CInt(Right(Sifre, 3)))
        Dim Uzunluk As Integer
        Uzunluk = CDbl(X) * 2 + CDbl(Hata)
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
            KeyAsc = Asc(Mid$(CodeKey, CLng(i Mod Len(CodeKey)) + 1, 1))
            funHash = funHash & Chr(DataAsc Xor KeyAsc)
        Next i

    End Function
End Class
