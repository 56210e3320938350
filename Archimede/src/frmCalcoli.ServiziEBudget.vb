' Handles the selection lists for maintenance, insurance and balloon share, and the budget
' instalment box with its recalculation button. Each list handler ignores events while Loading and
' acts only when the new selection differs from the stored value. A real change refreshes the
' related figure and then recalculates instalments through ImpostaRate, unless NonCalcolareRata is
' set. The budget box shows editable two-decimal text while focused and is reformatted with
' PsaMaschera on leaving. The button sends the radio-button choice to ApprossimaRataRichiesta.
Option Compare Text

Imports System.Net.Sockets
Imports System.text
Imports System
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Drawing
Imports System.Data.SqlTypes
Imports System.Resources


Partial Public Class frmCalcoli
    Inherits System.Windows.Forms.Form

#Region "DEFINIZIONE VARIABILI"

#End Region

#Region "VARIE"

    Private Sub Elenco_Manutenzione_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Elenco_Manutenzione.SelectedIndexChanged
        If Loading Then
            Exit Sub
        End If
        ' The change test must run before CodManutenzione is overwritten, so picking the same code
        ' again triggers nothing; a list item that is not an integer makes CInt throw.
        Dim DatoCambiato As Boolean = (CodManutenzione <> CInt(Elenco_Manutenzione.SelectedItem.ToString))
        CodManutenzione = CInt(Elenco_Manutenzione.SelectedItem.ToString)
        If DatoCambiato = True Then
            ' A code of zero or less means no maintenance, so the instalment is set to zero
            ' instead of being looked up.
            If CodManutenzione > 0 Then
                ImpostaManutenzione(False)
            Else
                RataManutenzione = 0
            End If
            If Not NonCalcolareRata Then
                ImpostaRate()
            End If
        End If
    End Sub


    Private Sub Elenco_Assicurazione_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Elenco_Assicurazione.SelectedIndexChanged
        If Loading Then
            Exit Sub
        End If
        Dim DatoCambiato As Boolean = (CodAssicurazione <> CInt(Elenco_Assicurazione.SelectedItem.ToString))
        CodAssicurazione = CInt(Elenco_Assicurazione.SelectedItem.ToString)
        If DatoCambiato = True Then
            If CodAssicurazione > 0 Then
                ImpostaAssicurazione(False)
            Else
                RataAssicurazione = 0
            End If
            If Not NonCalcolareRata Then
                ImpostaRate()
            End If
        End If
    End Sub

    Private Sub Elenco_Balloon_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Elenco_Balloon.SelectedIndexChanged
        If Loading Then
            Exit Sub
        End If

        ' List items are percentages, so an item "20" is stored as 0.2.
        Dim DatoCambiato As Boolean = (PercVfg <> CSng(Elenco_Balloon.SelectedItem.ToString) / 100)

        PercVfg = CSng(Elenco_Balloon.SelectedItem.ToString) / 100

        If DatoCambiato = True Then
            If Not NonControllareDati Then
                ' Totals are refreshed before instalments, and each step can be skipped through
                ' its own flag.
                ImpostaTotali()
            End If
            If Not NonCalcolareRata Then
                ImpostaRate()
            End If
        End If

    End Sub

#End Region

#Region "GESTIONE FINESTRE"

    'PAGINA Generi_pag (RATA D'ACQUISTO SU BUDGET)
    Private Sub Rata_Budget_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Rata_Budget.GotFocus
        ' A zero or non-numeric value is cleared so the user types from scratch; otherwise it is
        ' shown with two decimals and no grouping, so it can be edited.
        If IsNumeric(Rata_Budget.Text) Then
            If CDec(Rata_Budget.Text) <> 0 Then
                Rata_Budget.Text = FormatNumber(Rata_Budget.Text, 2, TriState.False, TriState.False, TriState.False)
            Else
                Rata_Budget.Text = ""
            End If
        Else
            Rata_Budget.Text = ""
        End If

        InputPanel1.Enabled = True
    End Sub

    Private Sub Rata_Budget_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Rata_Budget.KeyDown
        If e.KeyCode = System.Windows.Forms.Keys.Enter Then
            ' Moving focus away triggers LostFocus, which applies the display format.
            TabPage4.Focus()
        End If
    End Sub

    Private Sub Rata_Budget_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Rata_Budget.LostFocus

        If IsNumeric(Rata_Budget.Text) Then
            If CDec(Rata_Budget.Text) <> 0 Then
                Dim SingoloCanone As Decimal
                SingoloCanone = CDec(Rata_Budget.Text)
                Rata_Budget.Text = Format(SingoloCanone, PsaMaschera)
            Else
                Rata_Budget.Text = ""
            End If

        Else
            Rata_Budget.Text = ""
        End If

        ' The input panel is enabled only while this box has focus.
        InputPanel1.Enabled = False
    End Sub

    Private Sub cmdRicalcolaRata_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRicalcolaRata.Click
        If Not IsNumeric(Rata_Budget.Text) Then
            Exit Sub
        End If

        If cValoreDaFinanziare <= 0 Then
            Exit Sub
        End If

        ' If neither radio button is checked, Paletto stays 0 and is passed as 0.
        Dim Paletto As Long
        If RadioButton1.Checked Then
            Paletto = 1
        ElseIf RadioButton2.Checked Then
            Paletto = 2
        End If
        ApprossimaRataRichiesta(Paletto)
    End Sub

#End Region

End Class
