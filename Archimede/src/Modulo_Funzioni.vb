' Shared helpers for a financing calculator: string handling for "|"-separated values and decimal
' commas, an SQL month-list condition, text-based rounding, and two loan computations. calcolaRata
' takes a financed amount, annual rate, term, final balloon (VFG), deferral days and payment
' timing, and returns "installment|loss" as one string, which resCodice can cut at the separator.
' Taeg turns an installment plan into a monthly cash flow and annualizes its internal rate. Option
' Compare Text makes the module's string comparisons case-insensitive.
Option Compare Text

Imports System.IO
Imports Microsoft.WindowsCE.Forms
Imports InTheHand.Data

Module Modulo_Funzioni

    Public Const Sep As String = "|"
    ''' <summary>
    ''' TipoPag values passed as the Due argument of the Financial functions: 0 pays at the end of
    ''' each month, 1 at its start.
    ''' </summary>
    Public Const gRataPosticipata As Integer = 0
    Public Const gRataAnticipata As Integer = 1

    Public Function ApplicationPath() As String
        Return System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)
    End Function

    Public Function resCodice(ByVal sStringa As String) As String

        ' IndexOf is 0-based while Mid is 1-based, so the length equals the characters before the
        ' separator: "A01|Desc" gives 3 and returns "A01". Without a separator the length is -1,
        ' which Mid rejects with an exception.
        Return Mid(sStringa, 1, sStringa.IndexOf(Sep))

    End Function

    Public Function Convert_Save(ByVal Valore) As String

        Dim sVal As String = Valore
        Dim PosVirgola As Integer

        ' Only the first comma becomes a dot, so "1234,56" turns into "1234.56".
        PosVirgola = InStr(1, sVal, ",", CompareMethod.Text)

        If PosVirgola > 0 Then
            Mid(sVal, PosVirgola, 1) = "."
        End If

        Return sVal

    End Function

    ''' <summary>
    ''' The SQL condition that a list of months separated by commas, as "24,36,48", holds Mesi as
    ''' one of its items, so that 6 does not match 36.
    ''' </summary>
    Public Function ListaContieneMesi(ByVal Campo As String, ByVal Mesi As Long) As String
        ' Four cases: the value alone, first item, last item, middle item.
        Return "(" & Campo & " = '" & Mesi & "' OR " & Campo & " Like '" & Mesi & ",%' OR " & _
               Campo & " Like '%," & Mesi & "' OR " & Campo & " Like '%," & Mesi & ",%')"
    End Function

    Public Function Arrotonda(ByVal Numero As Decimal, ByVal Num_Dec As Byte) As Double
        ' Rounds by formatting to Num_Dec decimals and parsing the text back, so 1.23456 with 2
        ' decimals gives 1.23 under the current culture.
        Return CDbl(CDec(FormatNumber(Numero, Num_Dec, TriState.False, TriState.False, TriState.True)))
    End Function

    Public Function calcolaRata(ByVal totDaFin As Decimal, ByVal VFG As Decimal, ByVal Tan As Single, ByVal Mesi As Integer, _
                                ByVal SpeseAmm As Decimal, ByVal ggDifferimento As Integer, ByVal TipoPag As Integer, _
                                ByVal TassoPivotContr As Single) As String

        Dim Tassom As Double
        Dim nrAppoggioRata As Decimal
        Dim ValoreAttualeDodiciRate As Decimal
        Dim ValoreAttualeVFG As Decimal
        Dim contDiff As Integer
        Dim DiffPerg As Decimal
        Dim nMesi As Integer

        ' Tan is an annual percentage: 6 gives 6 / 1200 = 0.005 per month.
        Tassom = Arrotonda(Tan / 1200, 8)
        nrAppoggioRata = 0
        ValoreAttualeDodiciRate = totDaFin
        ValoreAttualeVFG = 0

        contDiff = 0 : nMesi = Mesi : DiffPerg = 0

        If VFG > 0 Then
            ' The balloon falls one month after the last installment, so it is discounted over one
            ' extra period.
            nMesi = nMesi + 1
        End If

        If ggDifferimento > 0 Then
            ' Assigning the Double to an Integer rounds to even: 90 days give 2 months, 30 give 0,
            ' 45 give 0, 75 give 2.
            contDiff = (ggDifferimento - 30) / 30
            nMesi = nMesi + contDiff
        End If

        If VFG > 0 Then
            ValoreAttualeVFG = Arrotonda(Math.Abs(Microsoft.VisualBasic.Financial.PV(Tassom, nMesi, 0, (-VFG), TipoPag)), 2)
            ' Installments only have to cover what the balloon's present value leaves.
            ValoreAttualeDodiciRate = totDaFin - ValoreAttualeVFG
        End If

        If (totDaFin > 0) And (Mesi > 0) Then
            ' Pmt runs over Mesi, not nMesi; a zero amount or term leaves the installment at 0.
            nrAppoggioRata = Math.Abs(Microsoft.VisualBasic.Financial.Pmt(Tassom, Mesi, -ValoreAttualeDodiciRate, 0, TipoPag))
            nrAppoggioRata = Arrotonda(CDbl(nrAppoggioRata), 2)
            If ggDifferimento > 0 Then
                ' FV with no payments compounds the installment over the deferred months: 100 at
                ' 0.005 for 2 months gives 101.0025, stored as 101.00.
                nrAppoggioRata = Math.Abs(Microsoft.VisualBasic.Financial.FV(Tassom, contDiff, 0, CDec(nrAppoggioRata), TipoPag))
            End If
            nrAppoggioRata = Arrotonda(CDbl(nrAppoggioRata), 2)
        End If

        Dim VFGDifferito, ValAttRate, VALRATE12 As Decimal

        ' With a pivot rate, the installment plan is revalued at that rate and compared with the
        ' financed amount plus SpeseAmm.
        If TassoPivotContr > 0 Then

            Tassom = Arrotonda(TassoPivotContr / 1200, 8)

            If (VFG = 0) And (ggDifferimento = 0) Then
                'se non ho ne VFG ne differimento non devo attualizzare il VFG
                ValoreAttualeVFG = Arrotonda(Math.Abs(Microsoft.VisualBasic.Financial.PV(Tassom, Mesi, nrAppoggioRata, 0, TipoPag)), 2)
                DiffPerg = ValoreAttualeVFG - ValoreAttualeDodiciRate + SpeseAmm

            ElseIf (VFG = 0) And (ggDifferimento > 0) Then
                'se non ho VFG, ma ho il differimento devo attualizzare solo le rate
                'e poi attualizzo in base ai giorni di differimento anche questo valore
                ValoreAttualeVFG = Arrotonda(Math.Abs(Microsoft.VisualBasic.Financial.PV(Tassom, contDiff, 0, _
                                                      Microsoft.VisualBasic.Financial.PV(Tassom, Mesi, nrAppoggioRata, 0, TipoPag), TipoPag)), 2)
                DiffPerg = ValoreAttualeVFG - ValoreAttualeDodiciRate + SpeseAmm

            Else
                'se ho il VFG lo attualizzo ed gli sommo le rate attualizzate
                VFGDifferito = Arrotonda(Math.Abs(Microsoft.VisualBasic.Financial.PV(Tassom, nMesi, 0, -VFG, TipoPag)), 2)
                ' Installments are discounted to the start of payments, then over the deferral
                ' months.
                ValAttRate = Arrotonda(Math.Abs(Microsoft.VisualBasic.Financial.PV(Tassom, contDiff, 0, _
                                                Microsoft.VisualBasic.Financial.PV(Tassom, Mesi, nrAppoggioRata, 0, TipoPag), _
                                                TipoPag)), 2)

                VALRATE12 = VFGDifferito + ValAttRate
                DiffPerg = VALRATE12 - ValoreAttualeDodiciRate + SpeseAmm

            End If

            ' A positive difference means no loss and becomes 0; a negative one is kept as its
            ' magnitude, so DiffPerg is never negative.
            If DiffPerg > 0 Then
                DiffPerg = 0
            Else
                DiffPerg = Math.Abs(DiffPerg)
            End If
        End If

        ' CStr uses the current culture, so the decimal separator may be a comma.
        calcolaRata = CStr(nrAppoggioRata) & "|" & CStr(DiffPerg)


    End Function

    Public Function Taeg(ByVal Capitale_per_Taeg As Decimal, ByVal RATA As Decimal, ByVal NUM_RATE As Integer, _
                         ByVal VFG As Decimal, ByVal ggDifferimento As Integer, ByVal TipoPag As Integer) As Single

        Dim TAEG_MEDIO As Double = 0
        Dim IRREXCEL() As Double
        Dim Mese As Integer
        Dim nMesi As Integer = NUM_RATE
        Dim totRateDifferimento As Integer = 0

        ' End-of-month payments: index 0 is the outflow, 1..nMesi the installments, nMesi+1 the
        ' balloon. With 12 installments and 90 days, nMesi is 14, months 1-2 are 0 and 3-14 are
        ' RATA.
        If TipoPag = gRataPosticipata Then
            If (ggDifferimento > 0) Then
                'aggiusto il numero delle rate
                totRateDifferimento = (ggDifferimento - 30) / 30
                nMesi = nMesi + totRateDifferimento
            End If
            ' ReDim gives upper bound nMesi+1, so nMesi+2 elements.
            ReDim IRREXCEL(nMesi + 1)

            IRREXCEL(0) = -Capitale_per_Taeg
            For Mese = 1 To nMesi
                If totRateDifferimento > 0 Then
                    If Mese <= totRateDifferimento Then
                        'se ho, ad esempio, 4 rate di differimento
                        'nelle pirme 4 mensilita non devo pagare la rata
                        IRREXCEL(Mese) = 0
                    Else
                        IRREXCEL(Mese) = RATA
                    End If
                Else
                    IRREXCEL(Mese) = RATA
                End If
            Next Mese
            IRREXCEL(nMesi + 1) = VFG

        ElseIf TipoPag = gRataAnticipata Then
            'In questo caso il numero delle rate corrisponde al numero dei mesi

            If (ggDifferimento > 0) Then
                totRateDifferimento = (ggDifferimento - 30) / 30
                nMesi = nMesi + totRateDifferimento
            End If
            ' Start-of-month payments: without deferral the first installment is netted into index
            ' 0, indices 1..11 hold the rest of 12 installments, and index 12 holds the balloon.
            ReDim IRREXCEL(nMesi)

            If ggDifferimento > 0 Then
                IRREXCEL(0) = -Capitale_per_Taeg
            Else
                IRREXCEL(0) = -Capitale_per_Taeg + RATA
            End If

            For Mese = 1 To nMesi - 1
                If totRateDifferimento > 0 Then
                    If Mese <= totRateDifferimento Then
                        'se ho, ad esempio, 4 rate di differimento
                        'nelle pirme 4 mensilita non devo pagare la rata
                        IRREXCEL(Mese) = 0
                    Else
                        IRREXCEL(Mese) = RATA
                    End If
                Else
                    IRREXCEL(Mese) = RATA
                End If
            Next Mese
            IRREXCEL(nMesi) = VFG

        End If

        ' IRR returns a monthly rate starting from a 1% guess.
        TAEG_MEDIO = Microsoft.VisualBasic.Financial.IRR(IRREXCEL, 0.01)
        ' Compounds the monthly rate over 12 months as a percentage: 0.005 gives about 6.17.
        TAEG_MEDIO = (Math.Pow((1 + TAEG_MEDIO), 12) - 1) * 100
        ' Rounds through the "#0.00" text before converting to Single.
        Taeg = CSng(Format(TAEG_MEDIO, "#0.00"))

    End Function

End Module
