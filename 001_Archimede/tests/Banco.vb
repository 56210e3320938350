''' <summary>
''' What every test needs: the database beside Archimede.exe, made from the schema and the test
''' rows, and frmCalcoli opened as Sub Main opens it.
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
        Dim form As New Archimede.frmCalcoli
        form.Show()
        Application.DoEvents()
        Return form
    End Function

End Module
