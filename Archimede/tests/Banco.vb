Imports System.Reflection

''' <summary>
''' What every test needs: the database beside Archimede.exe, made from the schema and the test
''' rows, frmCalcoli opened as Sub Main opens it, fields typed in as a user does, and an answer to
''' the message boxes the form shows, so that no test waits on one.
''' </summary>
Module Banco

    Public ReadOnly Cartella As String = Path.GetDirectoryName(GetType(Archimede.frmCalcoli).Assembly.Location)

    Public Sub CreaDatabase(ByVal ParamArray scripts() As String)
        Dim file As String = Path.Combine(Cartella, "Dati_Finanziari.cdb")
        If IO.File.Exists(file) Then IO.File.Delete(file)
        IO.File.WriteAllBytes(file, New Byte() {})
        Dim conn As New InTheHand.AdoceNet.Connection
        conn.Open(file)
        For Each script As String In scripts
            conn.ExecuteNonQuery(IO.File.ReadAllText(Path.Combine(Cartella, script)))
        Next
        conn.Dispose()
    End Sub

    Public Function ApriForm() As Archimede.frmCalcoli
        CreaDatabase("Dati_Finanziari.sql", "Dati_Test.sql")
        Dim form As New Archimede.frmCalcoli
        form.Show()
        Application.DoEvents()
        Return form
    End Function

    ''' <summary>Focus enters the field, the text is typed, focus leaves it.</summary>
    Public Sub Scrivi(ByVal campo As TextBox, ByVal testo As String)
        Evento(campo, "OnGotFocus")
        campo.Text = testo
        Evento(campo, "OnLostFocus")
    End Sub

    Private Sub Evento(ByVal campo As Control, ByVal nome As String)
        GetType(Control).GetMethod(nome, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(campo, New Object() {EventArgs.Empty})
    End Sub

    ''' <summary>What a list shows, item after item.</summary>
    Public Function Voci(ByVal elenco As ComboBox) As String
        Return String.Join(", ", elenco.Items.Cast(Of Archimede.ArrayCombo).Select(Function(v) v.Des))
    End Function

    ''' <summary>Page 2 of a plan, with a car price whose down payment is the plan's default.</summary>
    Public Sub Pagina2(ByVal form As Archimede.frmCalcoli, ByVal piano As String, ByVal prezzo As String)
        form.Elenco_Piani.SelectedIndex = form.Elenco_Piani.FindStringExact(piano)
        form.TabControl1.SelectedIndex = 1
        Scrivi(form.Valore_Vettura, prezzo)
    End Sub

End Module

''' <summary>
''' Answers every message box shown while it lives with the given button, and keeps their texts.
''' </summary>
Public Class Risposta
    Implements IDisposable

    Private WithEvents Orologio As New Timer
    Private ReadOnly Bottone As DialogResult
    Public ReadOnly Messaggi As New List(Of String)

    Public Sub New(ByVal bottone As DialogResult)
        Me.Bottone = bottone
        Orologio.Interval = 20
        Orologio.Start()
    End Sub

    Private Sub Orologio_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Orologio.Tick
        For Each box As Form In Application.OpenForms.Cast(Of Form).ToList()
            If box.GetType().Name = "MessageBoxForm" Then
                Messaggi.Add(CStr(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box)))
                box.DialogResult = Bottone
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Orologio.Dispose()
    End Sub

End Class
