<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' A database made from the schema in a folder of its own, with the declaration AZ01/1 of one
''' company, and the rows a test adds.
''' </summary>
Friend Class Archivio

    Public ReadOnly Cartella As String = Path.Combine(Path.GetTempPath(), "cu2017-" & Guid.NewGuid().ToString("N"))
    Public ReadOnly Connessione As String = "Data Source=" & Path.Combine(Cartella, "CU2017.db")
    Public Shared ReadOnly Modelli As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Modelli")

    Public Sub New()
        Directory.CreateDirectory(Cartella)
        SQLitePCL.Batteries.Init()
        Using Db As New SqliteConnection(Connessione)
            Db.Open()
            Using Comando = Db.CreateCommand()
                Comando.CommandText = File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "CU2017.sql"))
                Comando.ExecuteNonQuery()
            End Using
        End Using
        Inserisci("AB_AZIENDE", "CodiceAz", "AZ01", "CF", "01234567890", "RS", "ROSSI COSTRUZIONI SRL")
        Inserisci("AB_FRONTESPIZIO", "CodiceAz", "AZ01", "ID", 1, "NG", 1, "NH", 1)
    End Sub

    ''' <summary>Adds a row of Tabella from pairs of column name and value.</summary>
    Public Sub Inserisci(ByVal Tabella As String, ByVal ParamArray Campi() As Object)
        Using Db As New SqliteConnection(Connessione)
            Db.Open()
            Using Comando = Db.CreateCommand()
                Dim Nomi As New List(Of String)
                For i As Integer = 0 To Campi.Length - 1 Step 2
                    Nomi.Add(Campi(i))
                    Comando.Parameters.AddWithValue("@p" & i, Campi(i + 1))
                Next
                Comando.CommandText = "INSERT INTO " & Tabella & " (" & String.Join(", ", Nomi) & ") VALUES (" & String.Join(", ", Nomi.Select(Function(n, i) "@p" & (i * 2))) & ")"
                Comando.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>A recipient of the declaration, with no modules.</summary>
    Public Sub Destinatario(ByVal Progressivo As Integer, ByVal CF As String, ByVal Cognome As String)
        Inserisci("D", "CodiceAz", "AZ01", "ID", 1, "PROGRESSIVO", Progressivo, "CF", CF, "COGNOME", Cognome)
    End Sub

    ''' <summary>
    ''' Prints with the form's class (late bound: the two classes share the same calls) into
    ''' Nome.pdf in the folder and returns the text of each page of the file it wrote.
    ''' </summary>
    Public Function Stampa(ByVal Modello As Object, ByVal Nome As String, Optional ByVal Progressivo As Long = 0, Optional ByVal CampoDOrdinamento As String = "PROGRESSIVO", Optional ByVal CampoOrdinamentoDaStampare As String = "") As String()
        Dim Prima = Directory.GetFiles(Cartella, "*.pdf")
        Assert.True(Modello.IniziaStampa(Modelli, "1", Connessione, "AZ01", Progressivo, CampoDOrdinamento, CampoOrdinamentoDaStampare))
        Modello.StampaDefinitivamente(Nome, Cartella, True)
        Dim Scritto As String = Directory.GetFiles(Cartella, "*.pdf").Except(Prima).Single()
        Using Documento = UglyToad.PdfPig.PdfDocument.Open(Scritto)
            Return Documento.GetPages().Select(Function(Pagina) Pagina.Text).ToArray()
        End Using
    End Function

End Class
