''' <summary>
''' Fills a format string, left to right, with up to nineteen values and returns the result. Each
''' string value fills the first backslash or exclamation-mark field in the string. Every other
''' value fills the first run of number placeholders. Each field is overwritten, so the next value
''' finds the next field. The working variables are module fields shared by every call, and
''' underscores are deleted only after all values are placed.
''' </summary>
Module PrintUsing

    Private v As Object
    Private n, k, i, j  As Short
    Private Posz, fin,inz,Lun As Short
    Private f, a, b As String


    Public Function USING_(ByVal FormString As String, Optional ByVal V1 As Object = Nothing, _
        Optional ByVal v2 As Object = Nothing, Optional ByVal v3 As Object = Nothing, _
        Optional ByVal v4 As Object = Nothing, Optional ByVal v5 As Object = Nothing, _
        Optional ByVal v6 As Object = Nothing, Optional ByVal v7 As Object = Nothing, _
        Optional ByVal V8 As Object = Nothing, Optional ByVal V9 As Object = Nothing, _
        Optional ByVal v10 As Object = Nothing, Optional ByVal V11 As Object = Nothing, _
        Optional ByVal V12 As Object = Nothing, Optional ByVal V13 As Object = Nothing, _
        Optional ByVal V14 As Object = Nothing, Optional ByVal V15 As Object = Nothing, _
        Optional ByVal V16 As Object = Nothing, Optional ByVal V17 As Object = Nothing, _
        Optional ByVal V18 As Object = Nothing, Optional ByVal v19 As Object = Nothing) As String

        ' The checks run from last to first, so the lowest-numbered argument after V1 that is
        ' Nothing decides n. For example, with v3 Nothing, n is 2 and v4 onward are ignored; V1 is
        ' always processed.
        n = 19
        If IsNothing(v19) Then n = 18
        If IsNothing(V18) Then n = 17
        If IsNothing(V17) Then n = 16
        If IsNothing(V16) Then n = 15
        If IsNothing(V15) Then n = 14
        If IsNothing(V14) Then n = 13
        If IsNothing(V13) Then n = 12
        If IsNothing(V12) Then n = 11
        If IsNothing(V11) Then n = 10
        If IsNothing(v10) Then n = 9
        If IsNothing(V9) Then n = 8
        If IsNothing(V8) Then n = 7
        If IsNothing(v7) Then n = 6
        If IsNothing(v6) Then n = 5
        If IsNothing(v5) Then n = 4
        If IsNothing(v4) Then n = 3
        If IsNothing(v3) Then n = 2
        If IsNothing(v2) Then n = 1
        f = FormString 'iniciar con FormString
        For i = 1 To n
            If i = 1 Then v = V1
            If i = 2 Then v = v2
            If i = 3 Then v = v3
            If i = 4 Then v = v4
            If i = 5 Then v = v5
            If i = 6 Then v = v6
            If i = 7 Then v = v7
            If i = 8 Then v = V8
            If i = 9 Then v = V9
            If i = 10 Then v = v10
            If i = 11 Then v = V11
            If i = 12 Then v = V12
            If i = 13 Then v = V13
            If i = 14 Then v = V14
            If i = 15 Then v = V15
            If i = 16 Then v = V16
            If i = 17 Then v = V17
            If i = 18 Then v = V18
            If i = 19 Then v = v19
            'v es el valor de turno 
            If VarType(v) = VariantType.String Then  '*** Tratando Tipos STRING 
                inz = InStr(f, "\") ' Posición del principio del formato
                fin = InStr(f, "!")    'Formato corto   
                If inz < 1 And fin < 1 Then GoTo NO_Puede_hacer_nada
                ' A "!" before any backslash is a one-character field, and with no backslash at
                ' all the "!" is used as well. A backslash with no closing one also becomes a
                ' one-character field.
                If fin > 0 And fin < inz Then   'Caso de ser Formato corto
                    inz = fin
                Else
                    If inz = 0 Then   ' Si se trata de hacer el caso más interno \MID\ 
                        inz = fin     '  on  fue bien construido por no partir con \ 
                    Else
                        fin = InStr(inz + 1, f, "\") ' Posición del final
                        If fin < 1 Then fin = inz
                    End If
                End If
                ' Example: a field "\  \" gives Lun 4, so "abcdef" is written as "abcd" and "ab"
                ' as "ab" plus two spaces.
                Lun = fin - inz + 1
                ' A \* field is replaced by the trimmed value, so f grows or shrinks. Other fields
                ' keep f's length because Mid assignment overwrites in place.
                If Mid(f, inz, 2) = "\*" Then '  Caso de inserto
                    f = Left(f, inz - 1) & RTrim(v) & Mid(f, fin + 1)
                Else
                    a = Space(Lun)
                    a = LSet(v, Len(a))
                    Mid(f, inz) = a
                End If
                '  termina if de STRING , empieza else para NUMERICOS  *****
            Else    '  tratando números *****
                ' A non-string value finds no field when no "#" is left in f, and then it leaves f
                ' unchanged.
                inz = InStr(f, "#") ' Posición del principio
                'si la posicion donde SE VA A INSERTAR ( inz ) es mayor que uno
                If inz >= 1 Then
                    'y el caracter anterior a "#" es un "+"   "+#"
                    If inz > 1 Then
                        Posz = inz - 1
                        If Mid(f, Posz, 1) = "+" Then inz = Posz
                    End If
                    fin = inz
                    ' The field extends over the #, ., 0 and , characters that follow, but a
                    ' trailing comma is left as text.
                    For Posz = inz + 1 To Len(f)
                        a = Mid(f, Posz, 1)
                        If a <> "#" And a <> "." And a <> "0" And a <> "," Then Exit For
                        fin = Posz
                    Next Posz
                    If Mid(f, fin, 1) = "," Then fin = fin - 1
                    Lun = fin - inz + 1
                    b = Mid(f, inz, Lun)
                    k = InStr(b, ".")
                    ' From the digit before the point onward, # becomes 0. For example, "##.##"
                    ' becomes "#0.00", and 0.5 then prints as "0.50".
                    If k > 1 Then
                        For j = k - 1 To Lun
                            If Mid(b, j, 1) = "#" Then Mid(b, j) = "0"
                        Next j
                    End If
                    Posz = InStr(b, "+")
                    ' For negative values the plus becomes a digit placeholder, so no literal plus
                    ' appears beside the minus sign that Format adds.
                    If Posz > 0 Then
                        If v < 0 Then Mid(b, Posz) = "#"
                    End If
                    a = Space(Lun)
                    a = RSet(Format(v, b), Len(a))
                    Mid(f, inz) = a

                End If
            End If 'de números
NO_Puede_hacer_nada:
        Next i

        ' Every underscore is removed, including any that came in with the values.
        Do
            i = InStr(f, "_")
            If i <= 0 Then Exit Do
            f = Left(f, i - 1) & Mid(f, i + 1)
        Loop

        USING_ = f

    End Function

   
End Module
