' Wraps the Configurazioni table, where each setting is identified by a TipoConf group plus a
' Codice string and holds a text value (Valore), a numeric value (ValoreNum) and an encrypted text
' value (ValoreBinary). The constructor opens a SQL Server connection and loads the whole table
' once into _dtConfigurazioni through ItemList. All GetConf* readers work only on that cached
' table through GetItemFromDT. UpdItem and its typed wrappers write to the database first and then
' patch the cached row. The connection stays open from construction until Dispose, which closes it
' and releases the cache.
Imports TPCommonDB

Public Class Configurazioni
    Implements IDisposable

#Region "Constants"
    ''' <summary>
    ''' Each member's numeric value is what the CodTipo column holds, so renumbering a member would
    ''' point it at different rows. The values are not contiguous.
    ''' </summary>
    Public Enum TipoConf
        Generiche = 0
        Sicurezza = 1
        ImportExport = 3
        CruscottoVend = 4
        Fornitori = 20
        ClientiFatt = 21
        Articoli = 40
        ArticoliEtichette = 41
        ArticoliFornitore = 45
        CodiciCassa = 50
        CodiciBilancia = 51
        Offerte = 55
        Loyalty = 70
        OrdiniForn = 80
        DocAcq = 81
        Inventario = 82
        TrasfMerci = 83
        DocProd = 84
        DocVend = 85
        OrdiniCliente = 86
        TPTouch = 9000
        TPTouch2 = 9001
        ServerCMD = 9002
    End Enum

    'SICUREZZA
    Public Const Sicurezza_StringID As String = "1"

    'GENERICHE
    Public Const Generiche_UsaPrezziVendNettoIVA As String = "1"
    ''' <summary>
    ''' Codice values restart at "1" in every group, so a code identifies a setting only together
    ''' with its TipoConf. For example, "1" is both Generiche_UsaPrezziVendNettoIVA and
    ''' Sicurezza_StringID.
    ''' </summary>
    Public Const Generiche_CodLocalizzazione As String = "2"
    Public Const Generiche_SMTPServer As String = "3"
    Public Const Generiche_SMTPServerPort As String = "4"
    Public Const Generiche_SMTPServerUserName As String = "5"
    Public Const Generiche_SMTPServerUserPwd As String = "6"
    Public Const Generiche_CronoWebURL As String = "7"
    Public Const Generiche_CronoWebServiceURL As String = "8"

    'IMPORT EXPORT
    Public Const ImportExport_RootPathFile As String = "1"
    Public Const ImportExport_PathTPPos_Imports As String = "2"
    Public Const ImportExport_CMDScaricoTerm As String = "3"
    Public Const ImportExport_CMDScaricoTermTimeout As String = "4"
    Public Const ImportExport_CMDScaricoTermParams As String = "5"
    Public Const ImportExport_TPTermEnableInterface As String = "6"
    Public Const ImportExport_TermDocAcqFullFileName As String = "7"
    Public Const ImportExport_TermEtichetteFullFileName As String = "8"
    Public Const ImportExport_CMDScontriniRealTime As String = "9"
    Public Const ImportExport_CMDScontriniRealTimeTimeout As String = "10"
    Public Const ImportExport_CMDScontriniRealTimeParams As String = "11"
    Public Const ImportExport_CMDPostImportScontrini As String = "12"
    Public Const ImportExport_CMDPostImportScontriniTimeout As String = "13"
    Public Const ImportExport_CMDPostImportScontriniParams As String = "14"
    Public Const ImportExport_CMDPostImportTPDocPV As String = "15"
    Public Const ImportExport_CMDPostImportTPDocPVTimeout As String = "16"
    Public Const ImportExport_CMDPostImportTPDocPVParams As String = "17"
    Public Const ImportExport_TermInventarioFullFileName As String = "18"
    Public Const ImportExport_PathFileDC As String = "19"
    Public Const ImportExport_PathFileDCRealTime As String = "20"
    Public Const ImportExport_TermOrdineFornFullFileName As String = "21"
    Public Const ImportExport_CodTipoContabilita As String = "22"
    Public Const ImportExport_TermVarPrzFullFileName As String = "23"
    Public Const ImportExport_ExportDocVendGGEODRestore As String = "24"
    Public Const ImportExport_ExportDocAcqGGEODRestore As String = "25"
    Public Const ImportExport_ExportScontriniGGEODRestore As String = "26"
    Public Const ImportExport_TPTermCreaArtNonTrovati As String = "27"
    Public Const ImportExport_PathFileFlussi As String = "28"
    Public Const ImportExport_FlussiCedi_CodTipo As String = "29"
    Public Const ImportExport_FlussiCeDi_Path As String = "30"
    Public Const ImportExport_FlussiCeDi_GGUltimaVendArtEtichette As String = "31"
    Public Const ImportExport_ECommCodTipo As String = "32"
    Public Const ImportExport_ECommIDPV As String = "33"
    Public Const ImportExport_ECommIDClienteFatt As String = "34"
    Public Const ImportExport_FlussiCeDi_UsaDescrArt As String = "35"
    Public Const ImportExport_FlussiCedi_UsaRepCassa As String = "36"
    Public Const ImportExport_FlussiCeDi_UsaAlberoMerc As String = "37"
    Public Const ImportExport_FlussiCeDi_UsaPrzVendCons As String = "38"
    Public Const ImportExport_FlussiCeDi_SpostaCodiciCassa As String = "39"
    Public Const ImportExport_TermDocVendFullFileName As String = "40"
    Public Const ImportExport_TermDocTrasfMerciFullFileName As String = "41"
    Public Const ImportExport_DocResetFLEsportato As String = "42"
    Public Const ImportExport_FlussiCeDi_PLUBilImportEnabled As String = "43"
    Public Const ImportExport_FlussiCeDi_PLUBilIngredientiImportEnabled As String = "44"
    Public Const ImportExport_FlussiCeDi_PLUBilBanchi As String = "45"
    Public Const ImportExport_FlussiCeDi_PLUBilBanchiConv As String = "46"
    Public Const ImportExport_FlussiCeDi_PLUBilCodCassaPrefix As String = "47"
    Public Const ImportExport_HoReCa_CodTipoSoftware As String = "48"
    Public Const ImportExport_HoReCa_ParamImport As String = "49"
    Public Const ImportExport_RepartiEsclusiFlussiCentralizzazione As String = "50"
    Public Const ImportExport_TPOrdiniIDPVRiferimento As String = "51"
    Public Const ImportExport_CodTipoLibroIngredienti As String = "52"
    Public Const ImportExport_ConfigurazioniLibroIngredienti As String = "53"
    Public Const ImportExport_ECommCodiceStore As String = "54"
    Public Const ImportExport_HoReCa_ParamImportPreconti As String = "55"
    Public Const ImportExport_FatturaPA_ProgressivoInvio As String = "56"
    Public Const ImportExport_FatturaPA_CodTemplateNomeFileExport As String = "57"
    Public Const ImportExport_FatturaPA_PathNotifiche As String = "58"
    Public Const ImportExport_FatturaPA_PathBackup As String = "59"
    Public Const ImportExport_FatturaPA_PathTrasmissioni As String = "60"
    Public Const ImportExport_FatturaPA_PathRicezioni As String = "61"
    Public Const ImportExport_FatturaPA_SoggettoEmittente_IDPaese As String = "62"
    Public Const ImportExport_FatturaPA_SoggettoEmittente_IDCodice As String = "63"
    Public Const ImportExport_FatturaPA_SoggettoEmittente_CodiceFiscale As String = "64"
    Public Const ImportExport_FatturaPA_SoggettoEmittente_Denominazione As String = "65"
    Public Const ImportExport_ImprtArtExcel_Avanzato As String = "66"
    Public Const ImportExport_IDNF As String = "67"
    Public Const ImportExport_TPTermIndirizziIP As String = "68"
    Public Const ImportExport_DocVendResetFLEsportaInfoFatturaPA As String = "69"
    Public Const ImportExport_Corrispettivi_PathExport As String = "70"
    Public Const ImportExport_Corrispettivi_Progressivo As String = "71"

    'CRUSCOTTO VENDITA
    Public Const CruscottoVend_CodTipoReparto As String = "1"

    'FORNITORI
    Public Const Fornitori_EnableAutoGenCod As String = "1"
    Public Const Fornitori_AutoGenCodPrefix As String = "2"

    'CLIENTI FATT
    Public Const ClientiFatt_EnableAutoGenCod As String = "1"
    Public Const ClientiFatt_AutoGenCodPrefix As String = "2"

    Public Const Articoli_CodAutoGenCod As String = "1"
    Public Const Articoli_EnableAlternativePrices As String = "2"
    Public Const Articoli_CodTipoValorizzazioneGiacenzaMagazzino As String = "3"
    Public Const Articoli_EnableFastIns As String = "4"
    Public Const Articoli_CambioPrzAqRicalcolaPrzVend As String = "5"
    Public Const Articoli_PropagaPrzVendClusterDefault As String = "6"
    Public Const Articoli_ElencoShowCodiciCassa As String = "7"
    Public Const Articoli_ElencoShowPrezziVendCluster As String = "8"
    Public Const Articoli_CodOrdinamentoElenco As String = "9"
    Public Const Articoli_ElencoMaxPageRows As String = "10"
    Public Const Articoli_AutoGenCodCentralizzazione As String = "11"
    Public Const Articoli_AutoGenCodCentralizzazionePrefix As String = "12"
    Public Const Articoli_ElencoShowDatiMagazzino As String = "13"
    Public Const Articoli_FastInsCreaPrezzoListino As String = "14"
    Public Const Articoli_CategoriaRequired As String = "15"
    ''' <summary>
    ''' Codes within a group need not be contiguous: Articoli goes from "15" straight to "17".
    ''' </summary>
    Public Const Articoli_GestPrezziVendArtRicalcolaPrezziVendArt As String = "17"
    Public Const Articoli_GestPrezziVendArtCodOrdinamento As String = "18"
    Public Const Articoli_GestPrezziVendArtCodTipoPrezzoAcq As String = "19"
    Public Const Articoli_ElencoShowInfoDiBaVend As String = "20"
    Public Const Articoli_GestPrezziVendArtPropagaPrezziVenditaTraCluster As String = "21"

    'ARTICOLI ETICHETTE
    Public Const ArticoliEtichette_TermCodTipoFile As String = "1"
    Public Const ArticoliEtichette_TermTracciatoCodCassaStart As String = "2"
    Public Const ArticoliEtichette_TermTracciatoCodCassaLenght As String = "3"
    Public Const ArticoliEtichette_TermTracciatoCodArtFornStart As String = "4"
    Public Const ArticoliEtichette_TermTracciatoCodArtFornLenght As String = "5"
    Public Const ArticoliEtichette_TermTracciatoQtaStart As String = "6"
    Public Const ArticoliEtichette_TermTracciatoQtaLenght As String = "7"
    Public Const ArticoliEtichette_EnableGenCodArtFornBarcode As String = "8"
    Public Const ArticoliEtichette_PrefissoCodArtFornBarcode As String = "9"
    Public Const ArticoliEtichette_GridInfoEtiProdCaptionColInfo1 As String = "10"
    Public Const ArticoliEtichette_GridInfoEtiProdCaptionColInfo2 As String = "11"
    Public Const ArticoliEtichette_GridInfoEtiProdCodInfoTipo1 As String = "12"
    Public Const ArticoliEtichette_GridInfoEtiProdCodInfoTipo2 As String = "13"
    Public Const ArticoliEtichette_GridInfoEtiProdCodInfoTipo3 As String = "14"
    Public Const ArticoliEtichette_GridInfoEtiProdCodInfoTipo4 As String = "15"
    Public Const ArticoliEtichette_GridInfoEtiProdCodInfoTipo5 As String = "16"
    Public Const ArticoliEtichette_GridInfoEtiProdDescrInfoTipo1 As String = "17"
    Public Const ArticoliEtichette_GridInfoEtiProdDescrInfoTipo2 As String = "18"
    Public Const ArticoliEtichette_GridInfoEtiProdDescrInfoTipo3 As String = "19"
    Public Const ArticoliEtichette_GridInfoEtiProdDescrInfoTipo4 As String = "20"
    Public Const ArticoliEtichette_GridInfoEtiProdDescrInfoTipo5 As String = "21"
    Public Const ArticoliEtichette_GridInfoEtiProdPathIconaInfoTipo1 As String = "22"
    Public Const ArticoliEtichette_GridInfoEtiProdPathIconaInfoTipo2 As String = "23"
    Public Const ArticoliEtichette_GridInfoEtiProdPathIconaInfoTipo3 As String = "24"
    Public Const ArticoliEtichette_GridInfoEtiProdPathIconaInfoTipo4 As String = "25"
    Public Const ArticoliEtichette_GridInfoEtiProdPathIconaInfoTipo5 As String = "26"

    Public Const ArticoliFornitore_ValorizzaPrzAcqPrezziVendCluster As String = "1"
    Public Const ArticoliFornitore_ValorizzaPrzVendPrezziVendCluster As String = "2"

    'CODICI BILANCIA
    Public Const CodiciBilancia_AutoGenCodPrefix As String = "1"
    Public Const CodiciBilancia_AutoGenCodLen As String = "2"

    'CODICI CASSA
    Public Const CodiciCassa_EnableAutoGenCod As String = "1"
    Public Const CodiciCassa_AutoGenCodPrefix As String = "2"
    Public Const CodiciCassa_AutoGenCodLen As String = "3"

    'OFFERTE
    Public Const Offerte_EnableAutoGenCod As String = "1"
    Public Const Offerte_AutoGenCodPrefix As String = "2"

    'LOYALTY
    Public Const Loyalty_TessereNonDomiciliate As String = "1"

    'ORDINI FORN
    Public Const OrdiniForn_OrderResendPwd As String = "1"
    Public Const OrdiniForn_CatalogoSoloArtOrdinabili As String = "2"
    Public Const OrdiniForn_QtaMaxRiga As String = "3"
    Public Const OrdiniForn_ImportoMinimo As String = "4"
    Public Const OrdiniForn_TrasmArtNonOrdinabili As String = "5"
    Public Const OrdiniForn_CodTipoValorizzazione As String = "6"
    Public Const OrdiniForn_TrasmSort As String = "7"
    Public Const OrdiniForn_TermTracciatoCodCassaStart As String = "8"
    Public Const OrdiniForn_TermTracciatoCodCassaLenght As String = "9"
    Public Const OrdiniForn_TermTracciatoCodArtFornStart As String = "10"
    Public Const OrdiniForn_TermTracciatoCodArtFornLenght As String = "11"
    Public Const OrdiniForn_TermTracciatoQtaStart As String = "12"
    Public Const OrdiniForn_TermTracciatoQtaLenght As String = "13"
    Public Const OrdiniForn_TermCodTipoFile As String = "14"

    'DOCUMENTI ACQUISTO
    Public Const DocAcq_GestPrezziVendArtRicalcolaPrezziVendArt As String = "1"
    Public Const DocAcq_GestPrezziVendArtCodOrdinamento As String = "2"
    Public Const DocAcq_TermTracciatoCodCassaStart As String = "3"
    Public Const DocAcq_TermTracciatoCodCassaLenght As String = "4"
    Public Const DocAcq_TermTracciatoCodArtFornStart As String = "5"
    Public Const DocAcq_TermTracciatoCodArtFornLenght As String = "6"
    Public Const DocAcq_TermTracciatoQtaStart As String = "7"
    Public Const DocAcq_TermTracciatoQtaLenght As String = "8"
    Public Const DocAcq_GestPrezziVendArtEnabled As String = "9"
    Public Const DocAcq_GestPrezziVendArtVisualizzaTuttiArticoli As String = "10"
    Public Const DocAcq_TermCodTipoFile As String = "11"
    Public Const DocAcq_CodTipoValorizzazione As String = "12"
    Public Const DocAcq_CercaCodCassaFallitoInsArt As String = "13"
    Public Const DocAcq_NotaCreditoMovimentaMag As String = "14"
    Public Const DocAcq_AbilitaCaricoConfezionamento As String = "15"
    Public Const DocAcq_LayoutEtichettaConfezionamento As String = "16"
    Public Const DocAcq_NumEtichetteConfezionamento As String = "17"
    Public Const DocAcq_StampanteEtichetteConfezionamento As String = "18"
    Public Const DocAcq_GestPrezziVendPropagaPrezziVenditaTraCluster As String = "19"

    'INVENTARIO
    Public Const Inventario_TermCodTipoFile As String = "1"
    Public Const Inventario_TermTracciatoCodCassaStart As String = "2"
    Public Const Inventario_TermTracciatoCodCassaLenght As String = "3"
    Public Const Inventario_TermTracciatoCodArtFornStart As String = "4"
    Public Const Inventario_TermTracciatoCodArtFornLenght As String = "5"
    Public Const Inventario_TermTracciatoQtaStart As String = "6"
    Public Const Inventario_TermTracciatoQtaLenght As String = "7"

    'TRASF MERCI
    Public Const TrasfMerci_EnableNewRowComplexCode As String = "1"
    Public Const TrasfMerci_NewRowComplexCodeCodCassaStart As String = "2"
    Public Const TrasfMerci_NewRowComplexCodeCodCassaLenght As String = "3"
    Public Const TrasfMerci_NewRowComplexCodeQtaStart As String = "4"
    Public Const TrasfMerci_NewRowComplexCodeQtaLenght As String = "5"
    Public Const TrasfMerci_NewRowComplexCodeQtaMisuraStart As String = "6"
    Public Const TrasfMerci_NewRowComplexCodeQtaMisuraLenght As String = "7"
    Public Const TrasfMerci_NewRowComplexCodeCostoTotaleStart As String = "8"
    Public Const TrasfMerci_NewRowComplexCodeCostoTotaleLenght As String = "9"
    Public Const TrasfMerci_NewRowComplexCodeQtaMisuraDecimali As String = "10"
    Public Const TrasfMerci_NewRowComplexCodeCostoTotaleDecimali As String = "11"
    Public Const TrasfMerci_PrintLayout As String = "12"
    Public Const TrasfMerci_CodTipoValorizzazione As String = "13"
    Public Const TrasfMerci_NewRowComplexCodeCostoTotaleLordoIVAStart As String = "14"
    Public Const TrasfMerci_NewRowComplexCodeCostoTotaleLordoIVALenght As String = "15"
    Public Const TrasfMerci_AbilitaFatturazione As String = "16"
    Public Const TrasfMerci_AbilitaImportOrdiniCliente As String = "17"

    'DOCUMENTI PRODUZIONE
    Public Const DocProd_GestPrezziVendArtEnabled As String = "1"
    Public Const DocProd_GestPrezziVendArtRicalcolaPrezziVendArt As String = "2"
    Public Const DocProd_GestPrezziVendArtCodOrdinamento As String = "3"
    Public Const DocProd_GestPrezziVendArtVisualizzaTuttiArticoli As String = "4"

    'DOCUMENTI VENDITA
    Public Const DocVend_SuffissoDDT As String = "1"
    Public Const DocVend_SuffissoFattAcc As String = "2"
    Public Const DocVend_IDClienteFattGenerico As String = "3"
    Public Const DocVend_PrintLayoutDDT As String = "4"
    Public Const DocVend_PrintLayoutFattAcc As String = "5"
    Public Const DocVend_PrintLayoutFattDiff As String = "6"
    Public Const DocVend_CausaleTrasportoDefaultDDT As String = "7"
    Public Const DocVend_CausaleTrasportoDefaultFattAcc As String = "8"
    Public Const DocVend_PrintNumCopie As String = "9"
    Public Const DocVend_AutoGenNumPrefix As String = "10"
    Public Const DocVend_PrintLayoutNotaCredito As String = "11"
    Public Const DocVend_SuffissoNotaCredito As String = "12"
    Public Const DocVend_PrintLayoutResoMerci As String = "13"
    Public Const DocVend_SuffissoResoMerci As String = "14"
    Public Const DocVend_SuffissoPreventivo As String = "15"
    Public Const DocVend_PrintLayoutPreventivo As String = "16"
    Public Const DocVend_EnableNumFattDiff As String = "17"
    Public Const DocVend_SuffissoFattDiff As String = "18"
    Public Const DocVend_AutoGenNumLenght As String = "19"
    Public Const DocVend_PrinterDeviceName As String = "20"

    'ORDINI CLIENTE
    Public Const OrdiniCliente_EnablePrintReceipt = "1"
    Public Const OrdiniCliente_ReceiptPrinterComPort = "2"
    Public Const OrdiniCliente_ReceiptPrinterBaudRate = "3"
    Public Const OrdiniCliente_ReceiptPrinterParity = "4"
    Public Const OrdiniCliente_ReceiptPrinterDataBit = "5"
    Public Const OrdiniCliente_ReceiptPrinterStopBits = "6"
    Public Const OrdiniCliente_ReceiptPrinterDeviceName = "7"
    Public Const OrdiniCliente_ReceiptPrinterCodModello = "8"
    Public Const OrdiniCliente_ReceiptPrinterCodSottoModello = "9"
    Public Const OrdiniCliente_NumberPrefix = "10"

    'TPTOUCH
    Public Const TPTouch_ShowJournal As String = "1"
    Public Const TPTouch_PwdAdmin As String = "2"
    Public Const TPTouch_HideTenderBills As String = "3"
    Public Const TPTouch_HideTenderCartaCredito As String = "4"
    Public Const TPTouch_HideTenderAssegno As String = "5"
    Public Const TPTouch_HideTenderBuoniPasto As String = "6"
    Public Const TPTouch_HideTenderRientri As String = "7"
    Public Const TPTouch_HideTenderBancomat As String = "8"
    Public Const TPTouch_TenderContantiPrinterCode As String = "9"
    Public Const TPTouch_TenderCartaCreditoPrinterCode As String = "10"
    Public Const TPTouch_TenderAssegnoPrinterCode As String = "11"
    Public Const TPTouch_TenderBuoniPastoPrinterCode As String = "12"
    Public Const TPTouch_TenderBancomatPrinterCode As String = "13"
    Public Const TPTouch_HideTenderCredito As String = "14"
    Public Const TPTouch_TenderCreditoPrinterCode As String = "15"
    Public Const TPTouch_EODEnableReportIVA As String = "16"
    Public Const TPTouch_CodTipoKB2Panel As String = "17"
    Public Const TPTouch_Intestazione1 As String = "18"
    Public Const TPTouch_Intestazione2 As String = "19"
    Public Const TPTouch_Intestazione3 As String = "20"
    Public Const TPTouch_Intestazione4 As String = "21"
    Public Const TPTouch_Intestazione5 As String = "22"
    Public Const TPTouch_TPPosPath As String = "23"
    Public Const TPTouch_EnableScontrinoCortesia As String = "24"
    Public Const TPTouch_EnableScontrinoParlante As String = "25"
    Public Const TPTouch_ScontrinoCortesiaAutomatico As String = "26"
    Public Const TPTouch_FormVendArtSingolaVendita As String = "27"
    Public Const TPTouch_ReportDaUltimaChiusuraSerale As String = "28"
    Public Const TPTouch_NFReceiptLayout As String = "29"
    Public Const TPTouch_NFPrinterDeviceName As String = "30"
    Public Const TPTouch_TenderContantiCaption As String = "31"
    Public Const TPTouch_TenderCartaCreditoCaption As String = "32"
    Public Const TPTouch_TenderAssegnoCaption As String = "33"
    Public Const TPTouch_TenderBuoniPastoCaption As String = "34"
    Public Const TPTouch_TenderBancomatCaption As String = "35"
    Public Const TPTouch_TenderCreditoCaption As String = "36"
    Public Const TPTouch_EODEnableReportTender As String = "37"
    Public Const TPTouch_NFNumCopie As String = "38"

    'TPTOUCH2
    Public Const TPTouch2_DBServer As String = "1"
    Public Const TPTouch2_DBName As String = "2"
    Public Const TPTouch2_DBUserName As String = "3"
    Public Const TPTouch2_DBUserPwd As String = "4"
    Public Const TPTouch2_TrasmScontriniSecondiAttesa As String = "5"

    'SERVER CMD
    Public Const ServerCMD_Indirizzo As String = "1"
    Public Const ServerCMD_Porta As String = "2"

    ''' <summary>
    ''' Short-backed enumeration in which Nessuna (-1) sits below the Default member (0).
    ''' </summary>
    Public Enum CodLocalizzazione As Short
        Nessuna = -1
        [Default] = 0
        Inglese = 1
    End Enum

    ''' <summary>
    ''' These names are used both inside the SQL text and as DataRow column indexers, so each one
    ''' must match the physical column name exactly.
    ''' </summary>
    Public Const TableName As String = "Configurazioni"
    Public Const TableField_ID As String = "IDConf"
    Public Const TableField_CodTipo As String = "CodTipo"
    Public Const TableField_Codice As String = "Codice"
    Public Const TableField_Descrizione As String = "Descrizione"
    Public Const TableField_DescrEstesa As String = "DescrEstesa"
    Public Const TableField_Valore As String = "Valore"
    Public Const TableField_ValoreNum As String = "ValoreNum"
    Public Const TableField_ValoreBinary As String = "ValoreBinary"
    Public Const TableField_TimeStampCol As String = "TimeStampCol"
#End Region

#Region "Public structure declarations"
    ''' <summary>
    ''' One setting row copied out of the cache. Because this is a Structure, GetItemFromDT hands
    ''' back a copy, and changing its fields never alters the cached DataTable or the database.
    ''' </summary>
    Public Structure Configurazione

        ''' <summary>
        ''' Stays -1 when the lookup found no row. GetConfBoolean relies on this value to tell a
        ''' missing setting from a stored one.
        ''' </summary>
        Public ID As Long
        Public CodTipo As TipoConf
        Public Codice As String
        Public Descrizione As String
        Public DescrEstesa As String
        Public Valore As String
        Public ValoreNum As Long
        Public ValoreBinary As String
        ''' <summary>
        ''' Holds whatever object the TimeStampCol column returned, unconverted.
        ''' </summary>
        Public TimeStamp As Object

        ''' <summary>
        ''' Called by GetItemFromDT before filling the fields, so a lookup that finds nothing yields
        ''' this state: ID -1, ValoreNum 0 and empty strings.
        ''' </summary>
        Public Sub SetDefault()

            Me.ID = -1
            ' The not-found state always reports Sicurezza, whichever group was actually
            ' requested.
            Me.CodTipo = TipoConf.Sicurezza
            Me.Codice = String.Empty
            Me.Descrizione = String.Empty
            Me.ValoreBinary = String.Empty
            Me.DescrEstesa = String.Empty
            Me.Valore = String.Empty
            Me.ValoreNum = 0
            Me.TimeStamp = Nothing

        End Sub

    End Structure
#End Region

#Region "Private members"
    Private disposedValue As Boolean ' Per rilevare chiamate ridondanti
    ''' <summary>
    ''' Opened in the constructor and kept open for the object's lifetime. ItemList and UpdItem
    ''' share it, and Dispose closes it.
    ''' </summary>
    Private _DBConn As SqlClient.SqlConnection = Nothing      'Connessione al DB
    ''' <summary>
    ''' In-memory copy of the whole table, filled once by the constructor. Every GetConf* reader
    ''' goes through this copy, so rows changed in the database by other code are not seen until a
    ''' new instance is created. UpdItem keeps it in step with its own writes.
    ''' </summary>
    Private _dtConfigurazioni As DataTable = Nothing
#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Queries the database directly on every call and does not refresh _dtConfigurazioni. The
    ''' constructor calls it with no arguments to load every row.
    ''' </summary>
    Public Function ItemList(Optional ByVal Filter As String = Nothing, Optional ByVal Sort As String = Nothing) As DataTable

        Dim SQLQry As String
        ' ValoreBinary is decrypted on the server with DecryptByPassPhrase and cast to
        ' VARCHAR(MAX), so callers receive plain text under the same column name.
        SQLQry = "SELECT IDConf, CodTipo, Codice, Descrizione, DescrEstesa, Valore, ValoreNum, TimeStampCol, Cast(DecryptByPassPhrase('<PASSPHRASE>', ValoreBinary) AS VARCHAR(MAX)) AS ValoreBinary FROM {0}"
        SQLQry = String.Format(SQLQry, TableName)

        ' Filter is appended verbatim after WHERE, and Sort after ORDER BY. Each must therefore be
        ' complete SQL text using the table's column names; null or blank values are skipped.
        If Not String.IsNullOrWhiteSpace(Filter) Then SQLQry = SQLQry & " WHERE " & Filter
        If Not String.IsNullOrWhiteSpace(Sort) Then SQLQry = SQLQry & " ORDER BY " & Sort

        Dim dtRis As DataTable
        Dim MSSQL As MSSQLServer = New MSSQLServer()
        ' GetItemFromDT and UpdItem look rows up with Rows.Find on (CodTipo, Codice). The returned
        ' table must therefore carry these two columns as its primary key, in this order, or Find
        ' throws.
        dtRis = MSSQL.GetDataTable(SQLQry, _DBConn, New String() {Configurazioni.TableField_CodTipo, Configurazioni.TableField_Codice}, 360)
        MSSQL = Nothing

        Return dtRis
    End Function

    ''' <summary>
    ''' Looks up one setting in the cached table and converts the row to a Configurazione. A missing
    ''' row is not an error: the result is the SetDefault state with ID -1.
    ''' </summary>
    Public Function GetItemFromDT(ByVal CodTipo As TipoConf, ByVal Codice As String) As Configurazione
        Dim dr As DataRow
        Dim Ris As Configurazione

        ' ToString("D") gives the numeric text of the enumeration, for example "3" for
        ' ImportExport rather than the name. This matches the numeric CodTipo key.
        dr = _dtConfigurazioni.Rows.Find(New Object() {CodTipo.ToString("D"), Codice})

        Ris = New Configurazione
        Ris.SetDefault()

        If dr IsNot Nothing Then
            Ris.ID = CLng(dr(Configurazioni.TableField_ID))
            Ris.CodTipo = CType(CInt(dr(Configurazioni.TableField_CodTipo)), TipoConf)
            Ris.Codice = dr(Configurazioni.TableField_Codice).ToString()
            Ris.Descrizione = dr(Configurazioni.TableField_Descrizione).ToString()
            Ris.DescrEstesa = dr(Configurazioni.TableField_DescrEstesa).ToString()
            Ris.Valore = dr(Configurazioni.TableField_Valore).ToString()
            ' CLng fails on a DBNull, so a row with no ValoreNum raises an exception here instead
            ' of reading as 0.
            Ris.ValoreNum = CLng(dr(Configurazioni.TableField_ValoreNum))
            Ris.ValoreBinary = dr(Configurazioni.TableField_ValoreBinary).ToString()
            Ris.TimeStamp = dr(Configurazioni.TableField_TimeStampCol)
        End If

        Return Ris
    End Function

    ''' <summary>
    ''' Returns ValoreNum unchanged. A missing setting yields 0.
    ''' </summary>
    Public Function GetConfValInt64(ByVal CodTipo As TipoConf, ByVal Codice As String) As Long
        Dim item As Configurazione = GetItemFromDT(CodTipo, Codice)
        Return item.ValoreNum
    End Function

    ''' <summary>
    ''' CInt raises an overflow exception when the stored ValoreNum lies outside the Integer range.
    ''' </summary>
    Public Function GetConfValInt32(ByVal CodTipo As TipoConf, ByVal Codice As String) As Integer
        Dim item As Configurazione = GetItemFromDT(CodTipo, Codice)
        Return CInt(item.ValoreNum)
    End Function

    ''' <summary>
    ''' CShort raises an overflow exception outside -32768..32767.
    ''' </summary>
    Public Function GetConfValInt16(ByVal CodTipo As TipoConf, ByVal Codice As String) As Short
        Dim item As Configurazione = GetItemFromDT(CodTipo, Codice)
        Return CShort(item.ValoreNum)
    End Function

    ''' <summary>
    ''' CByte accepts only 0..255; a negative or larger ValoreNum raises an overflow exception.
    ''' </summary>
    Public Function GetConfValByte(ByVal CodTipo As TipoConf, ByVal Codice As String) As Byte
        Dim item As Configurazione = GetItemFromDT(CodTipo, Codice)
        Return CByte(item.ValoreNum)
    End Function

    ''' <summary>
    ''' Reads the Valore text with surrounding blanks removed. A missing setting yields an empty
    ''' string.
    ''' </summary>
    Public Function GetConfValString(ByVal CodTipo As TipoConf, ByVal Codice As String) As String
        Dim item As Configurazione = GetItemFromDT(CodTipo, Codice)
        Return item.Valore.Trim()
    End Function

    ''' <summary>
    ''' Only a stored ValoreNum of exactly 1 reads as True; 0, 2 or -1 all read as False. Default is
    ''' used only when the row does not exist at all, not when it exists with ValoreNum 0.
    ''' </summary>
    Public Function GetConfBoolean(ByVal CodTipo As TipoConf, ByVal Codice As String, Optional ByVal [Default] As Boolean = False) As Boolean
        Dim IItem As Configurazione
        Dim Ris As Boolean

        IItem = GetItemFromDT(CodTipo, Codice)
        Ris = [Default]
        ' ID is -1 only in the not-found state built by SetDefault.
        If IItem.ID <> -1 Then
            Ris = IItem.ValoreNum.Equals(1L)
        End If

        Return Ris
    End Function

    ''' <summary>
    ''' The stored value is a scaled integer. For example, ValoreNum 1250 with the default Decimals
    ''' 2 gives 1250 / 100 = 12.5. With Decimals 0 the number comes back unchanged, and a missing
    ''' setting gives 0.
    ''' </summary>
    Public Function GetConfValDecimal(ByVal CodTipo As TipoConf, ByVal Codice As String, Optional ByVal Decimals As Byte = 2) As Decimal
        ' 10 ^ Decimals is computed as a Double, and the division below is also done in Double
        ' before CDec converts the result.
        Dim Denom As Double = 10 ^ Decimals
        Dim item As Configurazione = GetItemFromDT(CodTipo, Codice)
        Return CDec(item.ValoreNum / Denom)
    End Function

    ''' <summary>
    ''' Returns the text that ItemList decrypted on the server, with surrounding blanks removed.
    ''' </summary>
    Public Function GetConfValBinary(ByVal CodTipo As TipoConf, ByVal Codice As String) As String
        Dim item As Configurazione = GetItemFromDT(CodTipo, Codice)
        Return item.ValoreBinary.Trim()
    End Function

    ''' <summary>
    ''' Writes both Valore and ValoreNum, so every caller overwrites the column it does not use. The
    ''' UPDATE never inserts: the (CodTipo, Codice) row must already exist. The database write runs
    ''' before the cache update, so a failed command leaves the cache untouched. ValoreBinary is
    ''' never changed here.
    ''' </summary>
    Public Sub UpdItem(ByVal CodTipo As TipoConf, ByVal Codice As String, ByVal Valore As String, ByVal ValoreNum As Long)
        Dim SQLQuery As String
        Dim DR As DataRow

        ' Values travel as SQL parameters, not as text in the statement. Only the table name is
        ' formatted in.
        SQLQuery = "UPDATE {0} SET Valore = @Valore, ValoreNum = @ValoreNum WHERE CodTipo = @CodTipo AND Codice = @Codice"
        SQLQuery = String.Format(SQLQuery, TableName)

        Using Cmd As New SqlClient.SqlCommand(SQLQuery, _DBConn)
            Cmd.CommandTimeout = 30
            ' If Valore is Nothing, the database receives an empty string.
            Cmd.Parameters.AddWithValue("@Valore", If(Valore, String.Empty))
            Cmd.Parameters.AddWithValue("@ValoreNum", ValoreNum)
            ' CodTipo is sent as its integer value, which is what the CodTipo column stores.
            Cmd.Parameters.AddWithValue("@CodTipo", CInt(CodTipo))
            Cmd.Parameters.AddWithValue("@Codice", Codice)
            Cmd.ExecuteNonQuery()
        End Using

        ' Uses the same key form as GetItemFromDT, so later reads through the cache see the new
        ' values without reloading.
        DR = _dtConfigurazioni.Rows.Find(New Object() {CodTipo.ToString("D"), Codice})
        ' If the row is missing from the cache, Find returns Nothing and this line throws, after
        ' the UPDATE has already run.
        DR.BeginEdit()
        DR(Configurazioni.TableField_Valore) = Valore
        DR(Configurazioni.TableField_ValoreNum) = ValoreNum
        DR.EndEdit()
    End Sub

    ''' <summary>
    ''' Stores 1 or 0 in ValoreNum and empties Valore. This matches GetConfBoolean, which compares
    ''' ValoreNum with 1.
    ''' </summary>
    Public Sub UpdConfBoolean(ByVal CodTipo As TipoConf, ByVal Codice As String, Valore As Boolean)
        Dim iValore As Integer
        If Valore Then iValore = 1 Else iValore = 0

        UpdItem(CodTipo, Codice, String.Empty, iValore)
    End Sub

    ''' <summary>
    ''' The text is trimmed before it is stored, and ValoreNum is reset to 0. Valore must not be
    ''' Nothing, because Trim is called on it.
    ''' </summary>
    Public Sub UpdConfString(ByVal CodTipo As TipoConf, ByVal Codice As String, Valore As String)
        UpdItem(CodTipo, Codice, Valore.Trim(), 0)
    End Sub

    ''' <summary>
    ''' The number goes to ValoreNum and Valore is emptied. A decimal setting read by
    ''' GetConfValDecimal must be passed already scaled, for example 12.5 with 2 decimals as 1250.
    ''' </summary>
    Public Sub UpdConfNumeric(ByVal CodTipo As TipoConf, ByVal Codice As String, Valore As Long)
        UpdItem(CodTipo, Codice, String.Empty, Valore)
    End Sub

#End Region

#Region "Construction/Destruction"
    ''' <summary>
    ''' The object is usable only after both steps succeed: the connection is opened, then the whole
    ''' table is cached. Every reader depends on _dtConfigurazioni being filled here.
    ''' </summary>
    Public Sub New(ByVal DBParams As MSSQLServer.DBParameters)
        Dim MSSQL As MSSQLServer

        MSSQL = New MSSQLServer
        ' The helper is used only to open the connection; the connection itself is kept in
        ' _DBConn.
        _DBConn = MSSQL.OpenDBConn(DBParams, 400, 120)
        MSSQL = Nothing

        ' If loading fails, the already open connection is disposed before the exception is
        ' rethrown. Without this, the connection would stay open, because the caller never
        ' receives an object to dispose.
        Try
            _dtConfigurazioni = Me.ItemList()
        Catch
            _DBConn.Dispose()
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' disposing is True when called from Dispose(). The managed connection and table are released
    ''' only in that case.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then

                ' The connection is closed only when open, then disposed in every case, and the
                ' field is set to Nothing. After this the object can no longer query or update.
                If _DBConn.State = ConnectionState.Open Then
                    _DBConn.Close()
                End If
                _DBConn.Dispose()
                _DBConn = Nothing

                ' The cache is checked for Nothing before it is disposed.
                If _dtConfigurazioni IsNot Nothing Then
                    _dtConfigurazioni.Dispose()
                    _dtConfigurazioni = Nothing
                End If

            End If

        End If
        ' Marks the object as disposed, so a second call skips the body. Without this flag, a
        ' repeated Dispose would read State on a connection that has already been set to Nothing.
        Me.disposedValue = True
    End Sub

    ''' <summary>
    ''' Public entry point for releasing the connection and the cache. It runs the shared cleanup
    ''' with disposing set to True, then tells the garbage collector not to call the finalizer.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Non modificare questo codice. Inserire il codice di pulitura in Dispose(disposing As Boolean).
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class
