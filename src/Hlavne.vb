' Runs one cash-register command given on the command line and shows its outcome on this form.
' Loading captures the arguments and starts a timer. The timer's first tick parses /port, /prikaz
' and /typ, builds the Pokladnica connection and the tRp descriptor, and dispatches on the
' command. A command either reads PLUs and sales into PLU.TXT, writes PLUs from WPLU.TXT to the
' register, clears PLU sales, or clears sales and then the PLUs themselves. Both text files sit in
' AktualnaCesta with semicolon-separated fields, and each command routine reports through
' LabelVysledok and the error labels and restores the default cursor when it ends.
Imports System.IO

Public Class Hlavne

    Private Pokladnica As Pokladnica
    ''' <summary>
    ''' Register descriptor (type, port, country SK) passed to each Pokladnica method call in this
    ''' class.
    ''' </summary>
    Private Rp As tRp
    ''' <summary>
    ''' Passed by reference to Pokladnica.Inicializacia; VynulovaniePredajaRP declares a local of
    ''' the same name that hides this field.
    ''' </summary>
    Private lResult As eCommunicationState = eCommunicationState.AllRight
    ''' <summary>
    ''' Directory of the executable: WPLU.TXT is read from it and PLU.TXT is written to it.
    ''' </summary>
    Public AktualnaCesta As String = AppDomain.CurrentDomain.BaseDirectory
    ''' <summary>
    ''' Filled from Environment.GetCommandLineArgs in Hlavne_Load, so element 0 is the program path
    ''' rather than a user argument.
    ''' </summary>
    Private ReadOnly Property Argumenty As String()
    Private ReadOnly Property Port As String
    Private ReadOnly Property Prikaz As String
    Private ReadOnly Property Typ As String

#Region "Metódy"
    ''' <summary>
    ''' Inicializácia pre výber portu
    ''' </summary>
    ''' <remarks></remarks>
    Private Function Inicializacia() As Boolean
        ' A failed argument check only leaves the labels unfilled; the connection is still built
        ' and the command dispatched with whatever values were parsed.
        Dim lArgumentyOK As Boolean = ArgumentySpracuj()
        If lArgumentyOK Then
            LabelPort2.Text = Port
            LabelPrikaz2.Text = Prikaz
        End If

        Pokladnica = New Pokladnica(Port, Typ, Me)

        Rp = New tRp With {
            .Typ = Typ,
            .Port = Port,
            .Krajina = eCountryCode.SK
        }

        ' The initialisation result is not consulted before dispatch; it only feeds the return
        ' value, together with the argument check.
        Dim lPokladnicaOK As Boolean = Pokladnica.Inicializacia(Rp, lResult)

        ' Any command outside these names, including a missing /prikaz, falls to the error
        ' message.
        Select Case Prikaz
            Case "NahrajPLU", "PredajPLU"
                CitajPredajZeKasy()
            Case "ZapisPLU"
                ZapisPluDoKasy()
            Case "ZmazPredajPLU"
                VynulovaniePredajaRP()
            Case "VymazatPLU"
                VymazaniePLU()
            Case Else
                LabelVysledok.Text = "Zadaný nesprávny príkaz!"
        End Select

        Return lArgumentyOK And lPokladnicaOK
    End Function

    Private Sub VymazaniePLU()
        Me.Cursor = Cursors.WaitCursor
        Try
            Dim lError As String = String.Empty
            ' Both clears run, the PLU clear even when clearing sales failed. Success needs an
            ' empty error text and AllRight from both.
            Dim lRPResult As eCommunicationState = Pokladnica.ClearPLUSales(Rp, lError)
            Dim lClearResult As eCommunicationState = Pokladnica.ClearPLU(Rp)
            LabelVysledok.Text = lRPResult.ToString
            If String.IsNullOrEmpty(lError) And lRPResult = eCommunicationState.AllRight Then
                If lClearResult = eCommunicationState.AllRight Then
                    LabelVysledok.Text = "PLU v pokladni boli vymazané"
                Else
                    LabelChyba2.Text = lClearResult.ToString
                End If
            Else
                LabelVysledok.Text = "Zlyhalo mazanie PLU v RP!"
                ' Appends the error text to whatever LabelChyba2 already shows, separated by a
                ' dash.
                LabelChyba2.Text += "-" & lError
            End If
        Catch ex As Exception
            LabelVysledok.Text = "Zlyhalo mazanie PLU v RP!"
            LabelChyba2.Text = ex.Message
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub VynulovaniePredajaRP()
        Me.Cursor = Cursors.WaitCursor
        Try
            Dim lError As String = String.Empty
            Dim lRPResult As eCommunicationState = Pokladnica.ClearPLUSales(Rp, lError)
            Dim lResult As eCommunicationState = eCommunicationState.AllRight
            LabelVysledok.Text = lRPResult.ToString

            ' Success requires both an empty error text and AllRight, so an AllRight result that
            ' comes with error text still counts as a failure.
            If String.IsNullOrEmpty(lError) And lRPResult = eCommunicationState.AllRight Then

                If lResult = eCommunicationState.AllRight Then
                    LabelVysledok.Text = "Tržby v pokladni boli vymazané"
                Else
                    LabelVysledok.Text = "Zlyhalo mazanie tržby na PLU v RP: "
                    LabelChyba2.Text = lResult.ToString
                End If
            Else
                LabelVysledok.Text = "Zlyhalo mazanie tržby na PLU v RP: "
                LabelChyba2.Text = lRPResult.ToString & lError
            End If

        Catch ex As Exception
            LabelVysledok.Text = "Zlyhalo mazanie tržby na PLU v RP: "
            LabelChyba1.Text = "CHYBA:"
            LabelChyba2.Text = ex.Message
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub ZapisPluDoKasy()
        Me.Cursor = Cursors.WaitCursor

        ' The missing-file check runs before the Try, so it has to restore the cursor itself
        ' before leaving.
        Dim lPluFile As FileInfo = New FileInfo(IO.Path.Combine(AktualnaCesta, "WPLU.TXT"))
        If Not lPluFile.Exists Then
            LabelVysledok.Text = $"Pozor, chýba súbor {IO.Path.Combine(AktualnaCesta, "WPLU.TXT")} "
            Me.Cursor = Cursors.Default
            Exit Sub
        End If

        Try
            Dim lListPLU As List(Of PLU) = New List(Of PLU)
            Dim lLine As String = String.Empty
            Using lReader As StreamReader = My.Computer.FileSystem.OpenTextFileReader(lPluFile.FullName)
                Do
                    lLine = lReader.ReadLine
                    If lLine IsNot Nothing Then
                        ' Each line needs nine semicolon fields: number, barcode, name, price,
                        ' price flag, department, tax rate, unit and link. A shorter or blank line
                        ' throws, and the catch below abandons the whole write, so no PLU reaches
                        ' the register.
                        Dim lPom As String() = lLine.Split(CChar(";"))
                        If lPom IsNot Nothing Then
                            Dim lPLU As PLU = New PLU
                            lPLU.NUMBER = CInt(lPom(0))
                            lPLU.BARCODE = lPom(1)
                            lPLU.NAME = lPom(2)
                            ' A dot or a comma is the decimal separator, whatever the current culture:
                            ' "1.50" and "1,50" both read as 1.5.
                            lPLU.PRICE = CDec(Convert.ToDouble(lPom(3).Replace(",", "."), Globalization.CultureInfo.InvariantCulture))
                            ' A fifth field equal to "2" sets OTHERPRICE to 0, and any other value
                            ' sets 1. For example, "5;123;Rozok;0,15;1;1;2;1;0" gives NUMBER 5,
                            ' PRICE 0.15, OTHERPRICE 1, DPT 1, TAXRATE 2, UNIT 1 and PLU_LINK 0.
                            lPLU.OTHERPRICE = If(lPom(4) = "2", 0, 1)
                            lPLU.DPT = CInt(lPom(5))
                            lPLU.TAXRATE = CInt(lPom(6))
                            lPLU.UNIT = CInt(lPom(7))
                            lPLU.PLU_LINK = CInt(lPom(8))
                            lListPLU.Add(lPLU)
                        End If
                    Else
                        Exit Do
                    End If
                Loop
            End Using

            Dim lResultMJ As eCommunicationState
            Dim lResultRT As eCommunicationState

            Dim lMjTable As New List(Of ItemInfo)
            lResultMJ = Pokladnica.GetRPMerneJednotky(Rp, lMjTable)

            Dim lDanTable As New List(Of ItemInfo)
            lResultRT = Pokladnica.GetRPDanoveHladiny(Rp, lDanTable)


            ' Writing needs a non-empty tax table and a successful unit read. The tax call's own
            ' status is not tested here, only the row count it produced.
            If lDanTable.Count > 0 AndAlso lResultMJ = eCommunicationState.AllRight Then
                If lListPLU.Count > 0 Then

                    Dim lState As List(Of PLU_RecordState) = New List(Of PLU_RecordState)
                    ' On success no message is set, so LabelVysledok keeps its previous text.
                    Dim lResult As eCommunicationState = Pokladnica.SetRP_PLUs(Rp, lListPLU, lState)
                    If lResult <> eCommunicationState.AllRight Then
                        LabelVysledok.Text = lResult.ToString
                    End If
                Else
                    LabelVysledok.Text = $"Neboli vybraté/zapísané žiadne karty do RP"
                End If
            Else
                If lResultMJ <> eCommunicationState.AllRight Then
                    LabelVysledok.Text = $"Zlyhal zápis PLU do RP: "
                    LabelChyba1.Text = "Chyba MJ"
                    LabelChyba2.Text = lResultMJ.ToString
                Else
                    ' Reached after a good unit read, so the empty tax table is blamed and the tax
                    ' status is shown, which may itself read AllRight.
                    LabelVysledok.Text = $"Zlyhal zápis PLU do RP: "
                    LabelChyba1.Text = "Chyba Daň"
                    LabelChyba2.Text = lResultRT.ToString
                End If
            End If
        Catch ex As Exception
            LabelVysledok.Text = $"Zlyhal zápis PLU do RP: {ex.Message}"
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub CitajPredajZeKasy()
        Me.Cursor = Cursors.WaitCursor
        Dim lData As List(Of PLU) = New List(Of PLU)
        Dim lResult As eCommunicationState
        Try
            lResult = Pokladnica.GetRP_PLUs(Rp, lData)
            Dim lDanTable As New List(Of ItemInfo)
            Dim lTaxResult As eCommunicationState = Pokladnica.GetRPDanoveHladiny(Rp, lDanTable)
            If lResult = eCommunicationState.AllRight AndAlso lDanTable.Count > 0 Then
                Dim vystup As String = IO.Path.Combine(AktualnaCesta, "PLU.TXT")
                Dim File As FileInfo = New FileInfo(vystup)
                ' The old PLU.TXT is deleted before writing, so a successful read with no PLUs
                ' leaves no output file at all.
                If File.Exists Then
                    File.Delete()
                End If
                If lData.Count > 0 Then
                    Using lWriter As StreamWriter = New StreamWriter(vystup)
                        For Each lItem As PLU In lData
                            ' Fields are number;barcode;name;price;department;tax
                            ' rate;quantity;amount. Quantity and amount get a dot as decimal
                            ' separator, while price keeps the current culture's format.
                            lWriter.WriteLine($"{lItem.NUMBER};{lItem.BARCODE};{lItem.NAME};{lItem.PRICE};{lItem.DPT};{lItem.TAXRATE};{lItem.QUANTITY.ToString.Replace(",", ".")};{lItem.AMOUNT.ToString.Replace(",", ".")}")
                        Next
                        lWriter.Flush()
                        lWriter.Close()
                    End Using
                End If
            Else
                ' A failed PLU read takes precedence. Otherwise the failure was an empty tax
                ' table, and its status is shown.
                If lResult <> eCommunicationState.AllRight Then
                    LabelVysledok.Text = lResult.ToString()
                Else
                    LabelVysledok.Text = lTaxResult.ToString()
                End If
            End If
            ' An empty result list replaces the message only when the register was read or holds no
            ' PLUs, so a failed read keeps its own.
            If lData.Count = 0 AndAlso (lResult = eCommunicationState.AllRight OrElse lResult = eCommunicationState.TrzbaNulova) Then
                LabelVysledok.Text = "Čítanie predaja ukončené. V RP nie je zaregistrovaný predaj!"
            End If
        Catch ex As Exception
            LabelVysledok.Text = $"Zlyhalo čítanie PLU z RP: {vbCrLf} {ex.Message}"
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Function ArgumentySpracuj() As Boolean

        Dim lPopisPoziadavky As String = $"Napríklad: TxtECR.exe ""/port=tcp://192.168.1.25:49999"" ""/prikaz=NahrajPLU"" ""/typ=363"""

        ' GetCommandLineArgs puts the program path first, so a count of 1 means no arguments were
        ' given.
        If Argumenty.Count = 1 Then
            MsgBoxy.MBx("Aplikáciu je potrebné spúšťať s parametrami!", lPopisPoziadavky, "")
            Return False
        End If

        For Each lArg As String In Argumenty

            ' Skips the program path and any argument that does not start with a slash.
            If Not lArg.StartsWith("/") Then
                Continue For
            End If

            ' Each argument is offered to all three names, and a later matching argument
            ' overwrites an earlier value.
            VratArgument(_Port, lArg, "port")
            VratArgument(_Prikaz, lArg, "prikaz")
            VratArgument(_Typ, lArg, "typ")

        Next lArg

        If String.IsNullOrEmpty(Port) Then
            MsgBoxy.MBx($"Aplikáciu je potrebné spúšťať s parametrom ""port""!", lPopisPoziadavky, "")
            Return False
        End If

        If String.IsNullOrEmpty(Prikaz) Then
            MsgBoxy.MBx($"Aplikáciu je potrebné spúšťať s parametrom ""prikaz""!", lPopisPoziadavky, "")
            Return False
        End If

        If String.IsNullOrEmpty(Typ) Then
            MsgBoxy.MBx($"Aplikáciu je potrebné spúšťať s parametrom ""typ""!", lPopisPoziadavky, "")
            Return False
        End If

        Return True
    End Function

    Private Sub VratArgument(ByRef pPremenna As String, ByVal pArgument As String, ByVal pNazov As String)

        If String.IsNullOrEmpty(pArgument) Or String.IsNullOrEmpty(pNazov) Then Exit Sub
        ' Matching ignores case and uses Contains, so the name may appear anywhere in the
        ' argument, not only right after the slash.
        If Not pArgument.ToLower.Contains(pNazov.ToLower) Then Exit Sub
        If pArgument.Length < pNazov.Length + 2 Then Exit Sub

        ' For example, "/port=COM1" gives Substring(6) = "COM1". "/typ=" passes the length check
        ' (5 ≥ 3 + 2) but yields an empty value, which ArgumentySpracuj then rejects.
        pPremenna = pArgument.Substring(pNazov.Length + 2) ' + 2 za "/" a "="

    End Sub
#End Region

#Region "Procedúry"
    Private Sub Hlavne_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The command runs from the timer rather than in Load, so Load returns and the form can be
        ' shown before the register is contacted.
        _Argumenty = Environment.GetCommandLineArgs()
        TimerAutoStart.Start()
    End Sub

    Private Sub ButtonKoniec_Click(sender As Object, e As EventArgs) Handles ButtonKoniec.Click
        Me.Close()
    End Sub
    Private Sub TimerAutoStart_Tick(sender As Object, e As EventArgs) Handles TimerAutoStart.Tick
        ' Stopping first makes the command run only once, on the first tick.
        TimerAutoStart.Stop()
        Inicializacia()
    End Sub


#End Region

End Class
