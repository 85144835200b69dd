''' <summary>
''' Turns values into text for XML output: booleans as "true" or "false", dates as year-month-day
''' with a two-digit month and day, strings padded with zeros or spaces, and numbers trimmed or
''' padded to two decimal places. The shared dateMask sets the date layout, and the helpers are
''' independent of one another.
''' </summary>
Public Module UtilXml

    Dim dateMask As String = "{0}-{1}-{2}"
    Function T(ByVal valor As Boolean) As String
        If Not valor Then
            Return "false"
        End If
        Return "true"
    End Function
    Function FormataData(ByVal valor As Date) As String
        Return String.Format(dateMask, valor.Year, IIf(valor.Month < 10, "0", "") & valor.Month, _
                                                   IIf(valor.Day < 10, "0", "") & valor.Day)
    End Function
    Function ColocaZerosAEsquerda(ByVal Valor As String, ByVal TamanhoCampo As Integer) As String
        Dim Contador As Integer
        ' For ColocaZerosAEsquerda("42", 5), the loop runs from 2 to 4 and gives "00042"; a value
        ' already at or beyond the width comes back unchanged.
        For Contador = Len(Valor) To TamanhoCampo - 1
            Valor = "0" & Valor
        Next
        Return Valor
    End Function

    Function ColocaZerosADireita(ByVal Valor As String, ByVal NumeroZeros As Integer) As String
        Dim Contador As Integer
        For Contador = 1 To NumeroZeros
            Valor = Valor & "0"
        Next
        Return Valor
    End Function
    Function InsereEspacos(ByVal NumEspacos As Integer, ByVal Texto As String) As String
        Dim Contador As Integer
        For Contador = 1 To NumEspacos
            Texto = Texto & " "
        Next
        Return Texto
    End Function

    Function ColocaZerosNasCasasDecimais(ByVal Valor As String) As String
        Dim Valores
        Valores = Split(Valor, ".")
        ' UBound is 0, which is False, when there is no dot. So "7" becomes "7.00", "1,234.5"
        ' becomes "1234.50", and "3.456" becomes "3.45", because extra digits are cut off, not
        ' rounded.
        If UBound(Valores) Then
            Select Case Len(Valores(1))
                Case 1
                    Return Replace(Valores(0), ",", "") & "." & Valores(1) & "0"
                Case 2
                    Return Replace(Valor, ",", "")
                Case Else
                    Return Replace(Valores(0), ",", "") & "." & Mid(Valores(1), 1, 2)
            End Select
        Else
            Return Replace(Valor, ",", "") & ".00"
        End If
    End Function
End Module
