''' <summary>
''' Prints declarations from a fresh Archivio database with the ordinary and the synthetic form
''' classes, and checks the text of each PDF page by its index. Each test creates its own database
''' folder and inserts recipients in D and module rows in G1, G2, G3, H and CT. It then prints
''' through Archivio.Stampa, or by calling IniziaStampa and StampaDefinitivamente late bound. Some
''' tests change process-wide state: the TEMP variable, a CU2017.sln file beside the program, and
''' the shared BasCostanti.Prova. They restore that state in Finally, and Archivio's assembly
''' attribute keeps the tests from running in parallel.
''' </summary>
Public Class StampaTests

    ''' <summary>
    ''' The "0.00" format uses the current culture's decimal separator, so 25000 becomes "25000.00"
    ''' or "25000,00", depending on the culture.
    ''' </summary>
    Private Shared Function Importo(ByVal Valore As Decimal) As String
        Return Valore.ToString("0.00")
    End Function

    <Fact>
    Public Sub OrdinarioStampaOgniFoglioNellOrdineDeiModuli()
        Dim Db As New Archivio
        Db.Inserisci("CT", "CodiceAz", "AZ01", "ID", 1, "CELLULARE", "3331234567")
        Db.Destinatario(1, "VRDGPP80C05F205X", "VERDI")
        Db.Destinatario(2, "BNCLCU85M41H501Z", "BIANCHI")
        Db.Inserisci("G1", "CodiceAz", "AZ01", "ID", 1, "PROGRESSIVO", 1, "MODULO", 1, "DB001001", "25000")
        Db.Inserisci("G1", "CodiceAz", "AZ01", "ID", 1, "PROGRESSIVO", 1, "MODULO", 2, "DB001001", "3000")
        Db.Inserisci("G2", "CodiceAz", "AZ01", "ID", 1, "PROGRESSIVO", 1, "MODULO", 1, "DB001511", "4500", "DB001706", DBNull.Value)
        Db.Inserisci("G3", "CodiceAz", "AZ01", "ID", 1, "PROGRESSIVO", 1, "MODULO", 1, "DN001001", "N1", "DN001030", "N30")
        Db.Inserisci("H", "CodiceAz", "AZ01", "ID", 1, "PROGRESSIVO", 1, "MODULO", 1, "AU001001", "CFPERC", "AU001003", DBNull.Value, "AU001104", "30")

        ' The page indexes follow from the sheets: 2 + 1 for VERDI + 8 for module 1 + 6 for module
        ' 2 + 1 for H + 1 for BIANCHI = 19. Index 3 is sheet 4 of module 1, so index 6 is its
        ' sheet 7 and index 10 its sheet 11. Index 11 is sheet 4 of module 2 and index 16 its
        ' sheet 11.
        Dim Pagine = Db.Stampa(New DllStampaModello.clsStampaModelloOrdinario, "CU")

        ' Sheets 1 and 2; VERDI: 3, module 1: 4 to 11, module 2 (no G2 row): 4 to 6 and 9 to 11,
        ' H: 12; BIANCHI: 3. The empty flags (VF5 on sheet 7, AU001003 on 12) print unchecked.
        Assert.Equal(19, Pagine.Length)
        Assert.Contains("ROSSI COSTRUZIONI SRL", Pagine(0))
        Assert.Contains("3331234567", Pagine(1))
        Assert.Contains("VERDI", Pagine(2))
        Assert.Contains(Importo(25000), Pagine(3))
        Assert.Contains(Importo(4500), Pagine(6))
        Assert.Contains("N30", Pagine(10))
        Assert.Contains(Importo(3000), Pagine(11))
        ' Module 2 has no G3 row, so its sheet 11 must not carry module 1's N30.
        Assert.DoesNotContain("N30", Pagine(16))
        Assert.Contains("CFPERC", Pagine(17))
        Assert.Contains(Importo(30), Pagine(17))
        Assert.Contains("BIANCHI", Pagine(18))
    End Sub

    <Fact>
    Public Sub SinteticoStampaIFogliSetteEOttoSoloSenzaRigheH()
        Dim Db As New Archivio
        Db.Destinatario(1, "VRDGPP80C05F205X", "VERDI")
        Db.Destinatario(2, "98765432109", "BIANCHI")
        Db.Inserisci("G1", "CodiceAz", "AZ01", "ID", 1, "PROGRESSIVO", 1, "MODULO", 1, "DB001001", "25000")
        Db.Inserisci("G2", "CodiceAz", "AZ01", "ID", 1, "PROGRESSIVO", 1, "MODULO", 1, "DB001511", "4500", "DB001583", "583")
        Db.Inserisci("G3", "CodiceAz", "AZ01", "ID", 1, "PROGRESSIVO", 1, "MODULO", 1, "ANNOTAZIONI", "Nota del modulo")
        Db.Inserisci("H", "CodiceAz", "AZ01", "ID", 1, "PROGRESSIVO", 1, "MODULO", 1, "AU001001", "CFPERC", "AU001003", DBNull.Value, "AU001104", "30")

        ' VERDI takes 1 + 4 + 1 = 6 pages and BIANCHI 3, for 9 in all. Indexes 6, 7 and 8 are
        ' BIANCHI's sheets 1, 7 and 8.
        Dim Pagine = Db.Stampa(New DllStampaModello.clsStampaModelloSintetico, "CU")

        ' VERDI: 1, module 1: 2 to 5, H: 6; BIANCHI, without H rows: 1, 7 and 8.
        Assert.Equal(9, Pagine.Length)
        Assert.Contains("VERDI", Pagine(0))
        Assert.Contains(Importo(25000), Pagine(1))
        Assert.Contains(Importo(4500), Pagine(2))
        Assert.Contains(Importo(583), Pagine(2))
        Assert.Contains("Nota del modulo", Pagine(4))
        Assert.Contains("CFPERC", Pagine(5))
        Assert.Contains(Importo(30), Pagine(5))
        Assert.Contains("BIANCHI", Pagine(6))
        Assert.Contains("BIANCHI", Pagine(7))
        ' 01234567890 is the company code that Archivio writes into AB_AZIENDE.
        Assert.Contains("01234567890", Pagine(7))
        ' The 11-character code keeps none of VERDI's last five characters.
        Assert.Equal("98765432109", Pagine(8))
    End Sub

    <Fact>
    Public Sub ConCU2017SlnAccantoAlProgrammaStampaUnCampioneSenzaLeggereRighe()
        Dim Db As New Archivio
        Db.Destinatario(1, "VRDGPP80C05F205X", "VERDI")
        ' Application.StartupPath is the test runner's folder. With the empty CU2017.sln there,
        ' the print gives 8 sample pages with fields filled by X and none of the database's names.
        Dim Segnale As String = Path.Combine(Application.StartupPath, "CU2017.sln")
        File.WriteAllText(Segnale, "")
        Try
            Dim Pagine = Db.Stampa(New DllStampaModello.clsStampaModelloSintetico, "Campione")

            Assert.Equal(8, Pagine.Length)
            Assert.Contains("XXXXXXXXXXXXXXXX", Pagine(1))
            Assert.DoesNotContain("VERDI", String.Concat(Pagine))
        Finally
            File.Delete(Segnale)
            ' Prova is a Shared field and outlives this test, so it is reset for the tests that
            ' follow in the same process.
            DllStampaModello.BasCostanti.Prova = False
        End Try
    End Sub

    <Fact>
    Public Sub ProgressivoOrdinamentoEValoreScelgonoIDestinatariSenzaSovrascrivere()
        Dim Db As New Archivio
        Db.Destinatario(1, "VRDGPP80C05F205X", "VERDI")
        Db.Destinatario(2, "BNCLCU85M41H501Z", "BIANCHI")

        ' Each recipient without modules prints its sheet 3 after sheets 1 and 2; a second print
        ' with the same object and PROGRESSIVO 0 prints all recipients again.
        Dim Modello As New DllStampaModello.clsStampaModelloOrdinario
        ' Progressivo 1 selects only recipient 1, which gives sheets 1 and 2 plus VERDI's sheet 3.
        Dim Uno = Db.Stampa(Modello, "CU", 1)
        Assert.Equal(3, Uno.Length)
        Assert.Contains("VERDI", Uno(2))

        ' The same object is reused with Progressivo 0 and a lower-case field name. Both
        ' recipients print, sorted by surname, so BIANCHI comes before VERDI.
        Dim PerCognome = Db.Stampa(Modello, "CU", 0, "cognome")
        Assert.Equal(4, PerCognome.Length)
        Assert.Contains("BIANCHI", PerCognome(2))
        Assert.Contains("VERDI", PerCognome(3))

        ' The value "BIANCHI" keeps only the recipient whose COGNOME matches it.
        Dim SoloBianchi = Db.Stampa(New DllStampaModello.clsStampaModelloOrdinario, "CU", 0, "COGNOME", "BIANCHI")
        Assert.Equal(3, SoloBianchi.Length)
        Assert.Contains("BIANCHI", SoloBianchi(2))

        ' Three prints named CU into one folder leave three files, with no file overwritten. That
        ' is also why Stampa can pick the new file as the single one that was not there before.
        Assert.True(File.Exists(Path.Combine(Db.Cartella, "CU.pdf")))
        Assert.True(File.Exists(Path.Combine(Db.Cartella, "CU- Copia(1).pdf")))
        Assert.True(File.Exists(Path.Combine(Db.Cartella, "CU- Copia(2).pdf")))
    End Sub

    <Fact>
    Public Sub UnSalvataggioNonRiuscitoNonFermaLaStampaENonVieneDatoPerRiuscito()
        Dim Db As New Archivio
        Db.Destinatario(1, "VRDGPP80C05F205X", "VERDI")
        Dim Manca As String = Path.Combine(Db.Cartella, "manca")
        Dim Temp As String = Environment.GetEnvironmentVariable("TEMP")
        Dim Messaggi As New List(Of String)
        ' The form timer ticks only while a message loop runs, such as that of a modal box. Every
        ' 200 ms it records the caption of each open modal form and closes it.
        Dim Chiudi As New Timer With {.Interval = 200}
        AddHandler Chiudi.Tick, Sub()
                                    For Each Messaggio In Application.OpenForms.OfType(Of Form)().Where(Function(f) f.Modal).ToArray()
                                        Messaggi.Add(Messaggio.Text)
                                        Messaggio.Close()
                                    Next
                                End Sub
        For Each Classe In {GetType(DllStampaModello.clsStampaModelloOrdinario), GetType(DllStampaModello.clsStampaModelloSintetico)}
            ' The TEMP folder of the pages is gone when the print starts: no page is saved, and the
            ' print still ends.
            Environment.SetEnvironmentVariable("TEMP", Manca)
            ' TEMP points to the missing folder only while the instance is built, then it is
            ' restored. So only what the constructor reads from TEMP sees that folder.
            Dim SenzaTemp As Object = Activator.CreateInstance(Classe)
            Environment.SetEnvironmentVariable("TEMP", Temp)
            ' IniziaStampa runs on a task with a one-minute limit, so a print that never ends
            ' fails the test instead of blocking it. Its result is not checked.
            Dim SenzaPagine = Task.Run(Function() SenzaTemp.IniziaStampa(Archivio.Modelli, "1", Db.Connessione, "AZ01", 0, "PROGRESSIVO", ""))
            Assert.True(SenzaPagine.Wait(TimeSpan.FromMinutes(1)))

            ' The merged file saved into a folder that does not exist: no message says it is saved.
            Dim Modello As Object = Activator.CreateInstance(Classe)
            Assert.True(Modello.IniziaStampa(Archivio.Modelli, "1", Db.Connessione, "AZ01", 0, "PROGRESSIVO", ""))
            Chiudi.Start()
            Modello.StampaDefinitivamente("CU", Manca, False)
            Chiudi.Stop()
        Next
        ' No modal form may have appeared for either class.
        Assert.Empty(Messaggi)
    End Sub

    <Fact>
    Public Sub SenzaModelliIniziaStampaRestituisceFalseENonStampa()
        Dim Db As New Archivio
        Db.Destinatario(1, "VRDGPP80C05F205X", "VERDI")
        Dim Temp As String = Environment.GetEnvironmentVariable("TEMP")
        ' TEMP is pointed at the test folder, so any PDF the classes write there would fail the
        ' check below.
        Environment.SetEnvironmentVariable("TEMP", Db.Cartella)
        Try
            For Each Modello As Object In {New DllStampaModello.clsStampaModelloOrdinario, New DllStampaModello.clsStampaModelloSintetico}
                ' The Modelli subfolder of Cartella is never created, so both classes must return
                ' False.
                Assert.False(Modello.IniziaStampa(Path.Combine(Db.Cartella, "Modelli"), "1", Db.Connessione, "AZ01", 0, "PROGRESSIVO", ""))
            Next
            Assert.Empty(Directory.GetFiles(Db.Cartella, "*.pdf"))
        Finally
            Environment.SetEnvironmentVariable("TEMP", Temp)
        End Try
    End Sub

End Class
