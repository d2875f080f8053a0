' Drives a cash register through the CCommLib library to list supported register types, read and
' write the PLU table, clear PLU records and sales, and read tax rates and measure units. Each
' public operation runs the same sequence: Inicializacia configures the library for the register's
' country, type and port, ConnectToRP opens the link, OpenTable opens a named table where one is
' needed, records are read or written, then the table is closed and the link disconnected. Status
' travels through a ByRef eCommunicationState that a step may overwrite, and each later step runs
' only if the earlier ones left it AllRight. Progress and errors are written to labels of the
' Hlavne form given to the second constructor.
Imports System.IO
Imports Elcom.ElcommLib

Public Class Pokladnica
    Implements IRp
    Private ReadOnly Property Port As String

    ''' <summary>
    ''' Stays 0 when the type string passed to a constructor is not numeric.
    ''' </summary>
    Private ReadOnly Property Typ As Integer
    Dim CommLib As CCommLib
    Dim rpList As List(Of ItemRP)
    Public Property Initialized As Boolean Implements IRp.Initialized
    ''' <summary>
    ''' Set only by the second constructor, so any method that updates labels or builds a file path
    ''' needs an instance created through that constructor.
    ''' </summary>
    Dim lHlavne As Hlavne
    Sub New(pPort As String, pTyp As String)
        Port = pPort
        If IsNumeric(pTyp) = True Then
            Typ = Convert.ToInt32(pTyp)
        End If
        CommLib = New CCommLib
    End Sub
    Sub New(pPort As String, pTyp As String, pHlavne As Hlavne)
        lHlavne = pHlavne
        Port = pPort
        If IsNumeric(pTyp) = True Then
            Typ = Convert.ToInt32(pTyp)
        End If
        CommLib = New CCommLib
    End Sub

#Region "Funkcie"

#Region "Normal User"
#Region "Initializácia a pomocne funkcie"

    ''' <summary>
    ''' Callers pass lResult as AllRight, so Initialized and the return value are True only if no
    ''' step below changed it. When the register type is rejected and the port step also fails, the
    ''' port code is assigned last and is the one reported. Port and type come from lRP, not from
    ''' the Port and Typ properties.
    ''' </summary>
    Public Function Inicializacia(lRP As tRp, ByRef lResult As eCommunicationState) As Boolean
        CommLib.Initialize(lRP.Krajina.ToString())
        If CommLib.SetActiveCashRegister(lRP.Typ) <> eGRetVal.RET_OK Then lResult = eCommunicationState.IncorrectRPSelected
        ' set port name
        If String.IsNullOrEmpty(lRP.Port) Then
            lResult = eCommunicationState.PortNeuvedeny
        Else
            If CommLib.SetConfigValue("port", lRP.Port) <> eGRetVal.RET_OK Then lResult = eCommunicationState.PortOpenningError ' Tento port má problémy
        End If

        Initialized = lResult = eCommunicationState.AllRight
        Return Initialized
    End Function
    ' Vypis do txt súboru sa mi hodil pri testovaní funkcnosti vsetkych typov. 

    Private Sub ZoznamPodporovanychRP(lRP As tRp)
        ' Writes one "ID - Nazov" line per register type, replacing any earlier Pokladnice.txt in
        ' the form's current folder.
        Dim val As List(Of ItemRP) = GetListRP(lRP.Krajina.ToString)
        Dim fullPath As String = Path.Combine(lHlavne.AktualnaCesta, "Pokladnice.txt")
        Using writer As StreamWriter = New StreamWriter(fullPath)
            For Each item As ItemRP In val
                writer.WriteLine($"{item.ID} - {item.Nazov}")
            Next
            writer.Flush()
            writer.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Returns a new list on every call and stores it in rpList. If the library cannot initialise
    ''' for the country code, the list is empty. Registers are numbered from 1 to the reported
    ''' count, and any index whose name cannot be read is skipped.
    ''' </summary>
    Public Function GetListRP(lCountryCode As String) As List(Of ItemRP) Implements IRp.GetListRP
        rpList = New List(Of ItemRP)
        If CommLib.Initialize(lCountryCode) = eGRetVal.RET_OK Then
            Dim lCount As Integer = CommLib.GetCashRegisterCount()
            Dim UID As eCashRegisterUID
            Dim Name As String = String.Empty
            For I = 1 To lCount
                If CommLib.GetCashRegisterName(I, UID, Name) = eGRetVal.RET_OK Then
                    rpList.Add(New ItemRP With {.ID = UID, .Nazov = Name})
                End If
            Next
        End If
        Return rpList
    End Function
#End Region

#Region "Vlastná implementácia"
#Region "Stiahnutie informácií z registračnej pokladnice"
    Public Function GetDKP(lRP As tRp) As eCommunicationState Implements IRp.GetDKP
        Throw New NotImplementedException()
    End Function
    Public Function GetRPInfo(lRP As tRp, ByRef lErpInfo As RPInfo) As eCommunicationState Implements IRp.GetRPInfo
        Throw New NotImplementedException()
    End Function
    Public Function GetRPUpTextLogo(lRP As tRp, ByRef lHeaderRows As List(Of String)) As eCommunicationState Implements IRp.GetRPUpTextLogo
        Throw New NotImplementedException()
    End Function

    Public Function GetRPDownTextLogo(lRP As tRp, ByRef lHeaderRows As List(Of String)) As eCommunicationState Implements IRp.GetRPDownTextLogo
        Throw New NotImplementedException()
    End Function

#End Region
#Region "Aktualizácia údajov na registračnej pokladnici"
    Public Function SetRPUpTextLogo(lRP As tRp, lLogoRows As List(Of String)) As eCommunicationState Implements IRp.SetRPUpTextLogo
        Throw New NotImplementedException()
    End Function
    Public Function SetRPDownTextLogo(lRP As tRp, lLogoRows As List(Of String)) As eCommunicationState Implements IRp.SetRPDownTextLogo
        Throw New NotImplementedException()
    End Function
    Public Function GetRPUpGraphicLogo(lRP As tRp) As eCommunicationState Implements IRp.GetRPUpGraphicLogo
        Throw New NotImplementedException()
    End Function

    Public Function GetRPDownGraphicLogo(lRP As tRp) As eCommunicationState Implements IRp.GetRPDownGraphicLogo
        Throw New NotImplementedException()
    End Function

    Public Function SetRPUpGraphicLogo(lRP As tRp) As eCommunicationState Implements IRp.SetRPUpGraphicLogo
        Throw New NotImplementedException()
    End Function
    Public Function SetRPDownGraphicLogo(lRP As tRp) As eCommunicationState Implements IRp.SetRPDownGraphicLogo
        Throw New NotImplementedException()
    End Function
    Public Function GetRP_DPT(lRP As tRp) As eCommunicationState Implements IRp.GetRP_DPT
        Throw New NotImplementedException()
    End Function
    Public Function SetRP_DPT(lRP As tRp) As eCommunicationState Implements IRp.SetRP_DPT
        Throw New NotImplementedException()
    End Function
    ''' <summary>
    ''' Reads the TAXGROUP table with rate and type columns into the caller's list.
    ''' </summary>
    Public Function GetRPDanoveHladiny(lRP As tRp, lResult As List(Of ItemInfo)) As eCommunicationState Implements IRp.GetRPDanoveHladiny
        Return GetValueList(lResult, lRP, "TAXGROUP", New String() {"TAXGROUP_RATE", "TAXGROUP_TYPE"})
    End Function
    ''' <summary>
    ''' Reads the MEASUREUNIT table with its name column into the caller's list.
    ''' </summary>
    Public Function GetRPMerneJednotky(lRP As tRp, lResult As List(Of ItemInfo)) As eCommunicationState Implements IRp.GetRPMerneJednotky
        Return GetValueList(lResult, lRP, "MEASUREUNIT", New String() {"MEASUREUNIT_NAME"})
    End Function

#End Region

#Region "PLU"
    Public Function SetRP_PLUs(lRP As tRp, lPluList As List(Of PLU), ByRef lLogResult As List(Of PLU_RecordState)) As eCommunicationState Implements IRp.SetRP_PLUs
        Dim lResult As eCommunicationState = eCommunicationState.AllRight
        lLogResult = New List(Of PLU_RecordState)
        If Inicializacia(lRP, lResult) Then
            If ConnectToRP(lResult) = True Then
                If OpenTable("PLU", lResult) = True Then
                    ' The record values below are joined in the same order as these eight header
                    ' columns, so both must change together.
                    Dim lRet As eGRetVal = CommLib.SetHeader(String.Join(vbTab, New String() {"PLU_PRICE", "PLU_NAME", "PLU_BARCODE", "PLU_TAXRATE", "PLU_DPT", "PLU_UNIT", "PLU_OTHERPRICE", "PLU_LINK"}))
                    If lRet = eGRetVal.RET_OK Then
                        Dim lCounter = 0
                        For Each lPLU As PLU In lPluList
                            ' Formats the price with two decimals and swaps a comma for a dot, so
                            ' 12.5 becomes "12.50" even when the current culture writes "12,50".
                            Dim lCena As String = String.Format("{0:#0.00}", lPLU.PRICE).Replace(",", ".")
                            lRet = CommLib.SetRecord(lPLU.NUMBER.ToString, String.Join(vbTab, lCena, lPLU.NAME, lPLU.BARCODE, lPLU.TAXRATE, lPLU.DPT, lPLU.UNIT, lPLU.OTHERPRICE, lPLU.PLU_LINK))
                            If lRet = eGRetVal.RET_OK Then

                            Else
                                ' The first rejected record stops the upload. The labels show its
                                ' PLU number and the library's return code, and records already
                                ' written stay on the register.
                                lHlavne.LabelChyba1.Text = "CHYBA:"
                                lHlavne.LabelChyba2.Text = $"PLU {lPLU.NUMBER}-{lRet}"
                                Exit For
                            End If
                            lCounter += 1
                            lHlavne.LabelPlu2.Text = $"{lCounter} / {lPluList.Count}"
                        Next
                    End If
                    ' Covers both a rejected header and a rejected record.
                    If lRet <> eGRetVal.RET_OK Then lResult = eCommunicationState.MakeFinalReport
                    CommLib.CloseTable()
                End If
                CommLib.Disconnect()
            End If
        End If
        Return lResult
    End Function
    Public Function GetRP_PLUs(lRP As tRp, ByRef lPluList As List(Of PLU)) As eCommunicationState Implements IRp.GetRP_PLUs
      ' Načítanie PLU
        Dim lResult As eCommunicationState = eCommunicationState.AllRight
        If Inicializacia(lRP, lResult) Then
            If ConnectToRP(lResult) = True Then
                If OpenTable("PLU", lResult) = True Then
                    Dim PLU_NUMBER As String = String.Empty
                    Dim PLU_VALUES As String = String.Empty
                    Dim rowList As New List(Of String)

                    Dim lHeader As String = String.Empty
                    Dim lRet As eGRetVal = CommLib.GetHeader(lHeader)
                    ' Each record comes back as its number plus these five columns, so a stored
                    ' row has six tab-separated fields: 0 number, 1 name, 2 barcode, 3 quantity, 4
                    ' amount, 5 tax rate.
                    lRet = CommLib.SetHeader(String.Join(vbTab, New String() {"PLU_NAME", "PLU_BARCODE", "PLU_QUANTITY", "PLU_AMOUNT", "PLU_TAXRATE"}))
                    CommLib.SetFilter(Nothing, Nothing, True)
                    Dim lRowCount = CommLib.GetRecordCount()
                    Dim lCancel = False '  Ak true rusí sa načítavanie
                    Dim lIndex As Integer = 0
                    ' With no rows, the result is TrzbaNulova, and when the header can't be set,
                    ' TableNotReaded; lPluList is not replaced in either case.
                    If lRet = eGRetVal.RET_OK AndAlso lRowCount > 0 Then
                        lRet = CommLib.GetFirstRecord(PLU_NUMBER, PLU_VALUES)
                        lHlavne.LabelPlu2.Text = $"{lIndex} / {lRowCount}"
                        ' Rows are only collected here and parsed after reading ends, so a failed
                        ' read yields no partly built PLU list.
                        While lRet <> eGRetVal.EMPTY_SET
                            rowList.Add(String.Join(vbTab, New String() {PLU_NUMBER, PLU_VALUES}))
                            lRet = CommLib.GetNextRecord(PLU_NUMBER, PLU_VALUES)
                            lIndex += 1
                            If lRet <> eGRetVal.RET_OK AndAlso lRet <> eGRetVal.EMPTY_SET Then
                                lCancel = True
                                lResult = eCommunicationState.ConnectionFailed
                                Exit While
                            End If

                            lHlavne.LabelPlu2.Text = $"{lIndex} / {lRowCount}"
                        End While
                        ' The list is replaced before the cancel check, so after a read error the
                        ' caller gets an empty list along with ConnectionFailed.
                        lPluList = New List(Of PLU)
                        If lCancel = False Then
                            For Each row As String In rowList
                                ' Quantity and amount come with a dot decimal point and are read
                                ' with the invariant culture, whatever the current one; "2.500"
                                ' becomes 2.5. Rows where both are zero are left out.
                                If Convert.ToDecimal(row.Split(vbTab)(3), Globalization.CultureInfo.InvariantCulture) = 0D AndAlso Convert.ToDecimal(row.Split(vbTab)(4), Globalization.CultureInfo.InvariantCulture) = 0D Then Continue For

                                lPluList.Add(New PLU(
                                             CInt(row.Split(vbTab)(0)),
                                             row.Split(vbTab)(1),
                                             row.Split(vbTab)(2),
                                             Convert.ToDecimal(row.Split(vbTab)(3), Globalization.CultureInfo.InvariantCulture),
                                             Convert.ToDecimal(row.Split(vbTab)(4), Globalization.CultureInfo.InvariantCulture),
                                             CInt(row.Split(vbTab)(5))
                                             )
                                             )


                            Next
                        End If


                    ElseIf Not (lRowCount > 0) Then
                        lResult = eCommunicationState.TrzbaNulova
                    Else
                        lResult = eCommunicationState.TableNotReaded
                    End If

                    CommLib.CloseTable()
                End If
                CommLib.Disconnect()
            End If
        End If

        Return lResult
    End Function
    Public Function ClearPLUSales(lRP As tRp, ByRef lAdditionalMessage As String) As eCommunicationState Implements IRp.ClearPLUSales
      Dim lResult As eCommunicationState = eCommunicationState.AllRight


        If Inicializacia(lRP, lResult) Then
            If ConnectToRP(lResult) Then
                ' Asks the register for a Z report on the PLU sales of the day without printing
                ' it. Unlike the table operations, this needs no open table.
                Dim lCode As eGRetVal = CommLib.MakeReport("PLU", String.Join(vbTab, New String() {"day", "Z_Report", "no_print", "Mode_R"}), "0", "0")
                If lCode = eGRetVal.RET_OK Then
                Else
                    ' Set only on failure, to the name of the library's return code, and left
                    ' untouched on success.
                    lAdditionalMessage = lCode.ToString
                    lResult = eCommunicationState.ReportMakingError
                End If
                CommLib.Disconnect()
            End If
        End If


        Return lResult
    End Function
    ''' <summary>
    ''' Instead of deleting records, every PLU number from 1 to the table's maximum is overwritten
    ''' with a blank entry: price 0, name "PLU n", barcode "0", and 1 for tax rate, department and
    ''' unit.
    ''' </summary>
    Public Function ClearPLU(lRP As tRp) As eCommunicationState Implements IRp.ClearPLU
        Dim lResult As eCommunicationState = eCommunicationState.AllRight
        If Inicializacia(lRP, lResult) Then
            If ConnectToRP(lResult) Then
                If OpenTable("PLU", lResult) = True Then
                    Dim lRet As eGRetVal = CommLib.SetHeader(String.Join(vbTab, New String() {"PLU_PRICE", "PLU_NAME", "PLU_BARCODE", "PLU_TAXRATE", "PLU_DPT", "PLU_UNIT", "PLU_OTHERPRICE"}))
                    Dim lCounter As Integer = 1
                    Dim lMaxnumber As String = String.Empty
                    ' Returns the highest programmable record number as text, which is then
                    ' compared as an integer.
                    Dim tableRet As eGRetVal = CommLib.GetTableInfo("programmable", lMaxnumber)
                    ' When the header also fails, the MakeFinalReport check below overrides this
                    ' state.
                    If tableRet <> eGRetVal.RET_OK Then lResult = eCommunicationState.TableNotReaded
                    While lRet = eGRetVal.RET_OK AndAlso tableRet = eGRetVal.RET_OK
                        ' The Boolean True is joined as the text "True" for the seven-column
                        ' header set above.
                        lRet = CommLib.SetRecord(lCounter.ToString, String.Join(vbTab, New Object() {"0", String.Format("PLU {0}", lCounter), "0", "1", "1", "1", True}))
                        lCounter += 1
                        ' The loop ends once the last record reported by GetTableInfo is written.
                        If lCounter > CInt(lMaxnumber) Then Exit While
                        ' The label shows the next number to write. With a maximum of 3, it reads
                        ' "2 / 3" after record 1 and "3 / 3" after record 2, and the loop exits
                        ' after record 3 without updating the label.
                        lHlavne.LabelPlu2.Text = $"{lCounter} / {lMaxnumber}"
                    End While
                    If lRet <> eGRetVal.RET_OK Then lResult = eCommunicationState.MakeFinalReport


                    CommLib.CloseTable()
                End If
                CommLib.Disconnect()
            End If
        End If


        Return lResult
    End Function
#End Region
#Region "KOMUNIKACNE FUNKCIE"
    ''' <summary>
    ''' Treats ALREADY_CONNECTED as success. Returns True only if lResult is still AllRight, so it
    ''' depends on the caller having a clean state from Inicializacia.
    ''' </summary>
    Private Function ConnectToRP(ByRef lResult As eCommunicationState) As Boolean
        Dim result As eGRetVal = CommLib.Connect(Nothing, Nothing)
        If result <> eGRetVal.RET_OK AndAlso result <> eGRetVal.ALREADY_CONNECTED Then lResult = eCommunicationState.ConnectionFailed
        Return lResult = eCommunicationState.AllRight
    End Function
    Private Function OpenTable(lTableName As String, ByRef lResult As eCommunicationState) As Boolean
        Dim openResult As eGRetVal = CommLib.OpenTable(lTableName)
        ' RET_OK, TABLE_ALREADY_OPEN, NO_FILTER_COLUMN and code 4112 count as a usable open table.
        ' TABLE_UNKNOWN maps to TableNotSupported, and any other code to TableNotReaded.
        Dim lOpened As Boolean = openResult = eGRetVal.RET_OK OrElse openResult = eGRetVal.TABLE_ALREADY_OPEN OrElse openResult = eGRetVal.NO_FILTER_COLUMN OrElse openResult = CType(4112, eGRetVal)
        If Not lOpened Then
            If openResult = eGRetVal.TABLE_UNKNOWN Then
                lResult = eCommunicationState.TableNotSupported
            Else
                lResult = eCommunicationState.TableNotReaded
            End If
        End If
        ' On success lResult is left unchanged.
        Return lOpened
    End Function

    ''' <summary>
    ''' Items are appended to the caller's list, which must already exist and is not cleared first.
    ''' The returned state reflects only initialisation, connection and table opening.
    ''' </summary>
    Private Function GetValueList(ByRef lValueList As List(Of ItemInfo), lRP As tRp, lTableName As String, ParamArray lColumns() As String) As eCommunicationState
        Dim lResult As eCommunicationState = eCommunicationState.AllRight
        If Inicializacia(lRP, lResult) Then
            If ConnectToRP(lResult) Then
                If OpenTable(lTableName, lResult) = True Then
                    ' A single column is passed as it is, and several are tab-joined in the given
                    ' order.
                    Dim lRet As eGRetVal = CommLib.SetHeader(If(lColumns.Count > 1, String.Join(vbTab, lColumns), lColumns(0)))
                    Dim ID = "0"
                    Dim VALUES As String = String.Empty
                    lRet = CommLib.GetFirstRecord(ID, VALUES)
                    ' Each ItemInfo receives the column count so that it can split VALUES into
                    ' that many fields.
                    If lRet = eGRetVal.RET_OK Then lValueList.Add(New ItemInfo(ID, VALUES, lColumns.Count))
                    ' Any code other than RET_OK, whether end of table or an error, ends the read.
                    While lRet = eGRetVal.RET_OK
                        lRet = CommLib.GetNextRecord(ID, VALUES)
                        If lRet = eGRetVal.RET_OK Then lValueList.Add(New ItemInfo(ID, VALUES, lColumns.Count))
                    End While
                    CommLib.CloseTable()
                End If
                CommLib.Disconnect()
            End If
        End If
        Return lResult
    End Function


#End Region
#End Region
#End Region
#End Region


End Class
