Imports System.Data.SqlClient

''' <summary>
''' Holds the numeric codes of the program's texts and looks their texts up in a map loaded once
''' from the LocStrings table, or from LocStrings_EN for English. One instance owns one open SQL
''' Server connection until it is disposed.
''' </summary>
Public Class LocStrings
    Implements IDisposable

#Region " Constants "
    ''' <summary>
    ''' Column names used by ItemList: Codice is the key column and Testo is the text column.
    ''' Renaming a column in the table means changing these constants.
    ''' </summary>
    Public Const TableField_Codice As String = "Codice"
    ''' <summary>
    ''' ItemList passes this name to GetHashTable as the value column, so whatever this column holds
    ''' for a row is what GetText returns for that row's code, after the &lt;CRLF&gt; replacement
    ''' and trimming.
    ''' </summary>
    Public Const TableField_Testo As String = "Testo"

    ''' <summary>
    ''' These small codes would fit in an Integer, but they are declared Long like all the others.
    ''' Because of that, GetText builds the same boxed key type for every code.
    ''' </summary>
    Public Const Generiche_MSG_ImportTerm As Long = 1
    ''' <summary>
    ''' Codes 1 to 6 form the smallest block. Every other block starts at 9000000001 or higher, so
    ''' these can never collide with a grouped code.
    ''' </summary>
    Public Const Generiche_MSG_ImportTerm2 As Long = 2
    ''' <summary>
    ''' The ERR code sits between two MSG codes in the same run, 2 and 4. The MSG, ERR, TXT and QST
    ''' parts of the names do not pick a separate range here or anywhere in the class. Only the
    ''' value ties a constant to its row.
    ''' </summary>
    Public Const Generiche_ERR_ImportTerm3 As Long = 3
    Public Const Generiche_MSG_NoDataExport As Long = 4
    ''' <summary>
    ''' Codes 5 and 6 share the CreaFileExcel name part but are two separate codes. Each needs its
    ''' own row, because GetText looks up exactly one code per call.
    ''' </summary>
    Public Const Generiche_MSG_CreaFileExcel As Long = 5
    Public Const Generiche_ERR_CreaFileExcel As Long = 6

    'Generiche
    Public Const Generiche_GridCaption_Codice As Long = 9000000001
    ''' <summary>
    ''' 9000000001 is larger than Integer.MaxValue, 2147483647. A constant of type Integer with this
    ''' value would not compile, so from here on every code needs Long.
    ''' </summary>
    Public Const Generiche_GridCaption_Descrizione As Long = 9000000002

    'TABELLA CERCACODART
    Public Const CercaCodArt_MSG_InsCodiceArt As Long = 400000000001
    ''' <summary>
    ''' The CercaCodArt codes, 400000000001 and 400000000002, are twelve digits long. They share the
    ''' 4000 prefix with the Art messages below, which go on at 004.
    ''' </summary>
    Public Const CercaCodArt_MSG_CodiceNonTrovato As Long = 400000000002

    'TABELLA Art
    Public Const Art_MSG_AcqDatiArt As Long = 400000000004
    ''' <summary>
    ''' 004 to 006 follow CercaCodArt's 001 and 002 in the same 400000000000 block. A new message in
    ''' either group has to be checked against both groups.
    ''' </summary>
    Public Const Art_MSG_SelArtEdit As Long = 400000000005
    Public Const Art_MSG_SelArtRead As Long = 400000000006

    'Caption field of griglia multi selezione
    Public Const Art_GridCaption_Codice As Long = 409000000001
    ''' <summary>
    ''' The Art captions run 001 to 022 in the 409 block, without gaps and in declaration order. The
    ''' groups that follow continue the same count from 023.
    ''' </summary>
    Public Const Art_GridCaption_Descrizione As Long = 409000000002
    Public Const Art_GridCaption_QtaConf As Long = 409000000003
    Public Const Art_GridCaption_CodRepartoCassa As Long = 409000000004
    Public Const Art_GridCaption_CodCategoria As Long = 409000000005
    Public Const Art_GridCaption_CodClasse As Long = 409000000006
    Public Const Art_GridCaption_CodSottoClasse As Long = 409000000007
    Public Const Art_GridCaption_DescrCategoria As Long = 409000000008
    Public Const Art_GridCaption_DescrClasse As Long = 409000000009
    Public Const Art_GridCaption_DescrSottoClasse As Long = 409000000010
    ''' <summary>
    ''' Art_GridCaption_AliquotaIVA is 409000000011, while DocAcq_GridCaption_AliquotaIVA is
    ''' 819000000023. The two share a name part but read different rows, so translating one leaves
    ''' the other unchanged.
    ''' </summary>
    Public Const Art_GridCaption_AliquotaIVA As Long = 409000000011
    Public Const Art_GridCaption_UnitaMisuraConf As Long = 409000000012
    Public Const Art_GridCaption_DescrRepartoCassa As Long = 409000000013
    Public Const Art_GridCaption_DescrProduttore As Long = 409000000014
    Public Const Art_GridCaption_CodiceCassa As Long = 409000000015
    ''' <summary>
    ''' PrezzoAcq here is 409000000016, and ArtPrzVend_GridCaption_PrezzoAcq below is 409000000024.
    ''' Two grids that show the same field still use separate codes and separate texts.
    ''' </summary>
    Public Const Art_GridCaption_PrezzoAcq As Long = 409000000016
    Public Const Art_GridCaption_PrezzoVendIvato As Long = 409000000017
    Public Const Art_GridCaption_DescrStato As Long = 409000000018
    Public Const Art_GridCaption_QtaGiacenza As Long = 409000000019
    Public Const Art_GridCaption_QtaMisuraGiacenza As Long = 409000000020
    Public Const Art_GridCaption_DescrGruppoArt As Long = 409000000021
    Public Const Art_GridCaption_UltimoCodiceCassa As Long = 409000000022

    'Caption field of griglia prezzi vendita
    Public Const ArtPrzVend_GridCaption_Descrizione As Long = 409000000023
    Public Const ArtPrzVend_GridCaption_PrezzoAcq As Long = 409000000024
    Public Const ArtPrzVend_GridCaption_PrezzoAcqIvato As Long = 409000000025
    Public Const ArtPrzVend_GridCaption_DataModifica As Long = 409000000026
    Public Const ArtPrzVend_GridCaption_PercMargine As Long = 409000000027
    Public Const ArtPrzVend_GridCaption_PercRicarico As Long = 409000000028
    ''' <summary>
    ''' PrezzoVendIvato takes 029. The plain PrezzoVend caption declared next takes 097, not 030,
    ''' and 030 goes to PrezzoVendCons instead.
    ''' </summary>
    Public Const ArtPrzVend_GridCaption_PrezzoVendIvato As Long = 409000000029
    ''' <summary>
    ''' Values do not follow declaration order. The plain sale-price captions use 097 to 101 while
    ''' their neighbours use 023 to 044. A new caption must take a number not already used anywhere
    ''' in the 409 range.
    ''' </summary>
    Public Const ArtPrzVend_GridCaption_PrezzoVend As Long = 409000000097
    Public Const ArtPrzVend_GridCaption_PrezzoVendCons As Long = 409000000030
    Public Const ArtPrzVend_GridCaption_PrezzoVendConsData As Long = 409000000031
    Public Const ArtPrzVend_GridCaption_PercMargine2 As Long = 409000000032
    Public Const ArtPrzVend_GridCaption_PercRicarico2 As Long = 409000000033
    ''' <summary>
    ''' Tiers 2 to 5 follow one pattern. PercMargine and PercRicarico continue the low sequence,
    ''' PrezzoVend takes the next number from 098 to 101, and PrezzoVendIvato takes the next low
    ''' number. For tier 2 that gives 032, 033, 098 and 034, and for tier 5 it gives 041, 042, 101
    ''' and 043.
    ''' </summary>
    Public Const ArtPrzVend_GridCaption_PrezzoVend2 As Long = 409000000098
    Public Const ArtPrzVend_GridCaption_PrezzoVendIvato2 As Long = 409000000034
    Public Const ArtPrzVend_GridCaption_PercMargine3 As Long = 409000000035
    Public Const ArtPrzVend_GridCaption_PercRicarico3 As Long = 409000000036
    Public Const ArtPrzVend_GridCaption_PrezzoVend3 As Long = 409000000099
    Public Const ArtPrzVend_GridCaption_PrezzoVendIvato3 As Long = 409000000037
    Public Const ArtPrzVend_GridCaption_PercMargine4 As Long = 409000000038
    Public Const ArtPrzVend_GridCaption_PercRicarico4 As Long = 409000000039
    Public Const ArtPrzVend_GridCaption_PrezzoVend4 As Long = 409000000100
    Public Const ArtPrzVend_GridCaption_PrezzoVendIvato4 As Long = 409000000040
    Public Const ArtPrzVend_GridCaption_PercMargine5 As Long = 409000000041
    Public Const ArtPrzVend_GridCaption_PercRicarico5 As Long = 409000000042
    Public Const ArtPrzVend_GridCaption_PrezzoVend5 As Long = 409000000101
    Public Const ArtPrzVend_GridCaption_PrezzoVendIvato5 As Long = 409000000043
    ''' <summary>
    ''' 044 closes the low run of ArtPrzVend captions. The next low number, 045, opens the ArtPVCont
    ''' group further down.
    ''' </summary>
    Public Const ArtPrzVend_GridCaption_CodStatoAssortimento As Long = 409000000044
    ''' <summary>
    ''' 102 and 103 continue the 409 range after the 097 to 101 block above.
    ''' </summary>
    Public Const ArtPrzVend_GridCaption_Codice As Long = 409000000102
    Public Const ArtPrzVend_GridCaption_DescrArt As Long = 409000000103


    'Caption field of griglia giacenza articolo puntovendita
    Public Const ArtPVCont_GridCaption_CodPV As Long = 409000000045
    Public Const ArtPVCont_GridCaption_DescrPV As Long = 409000000046
    Public Const ArtPVCont_GridCaption_QtaGiacenzaIniziale As Long = 409000000047
    Public Const ArtPVCont_GridCaption_QtaMisuraGiacenzaIniziale As Long = 409000000048
    Public Const ArtPVCont_GridCaption_ValGiacenzaIniziale As Long = 409000000049
    Public Const ArtPVCont_GridCaption_QtaAcquistato As Long = 409000000050
    Public Const ArtPVCont_GridCaption_QtaMisuraAcquistato As Long = 409000000051
    Public Const ArtPVCont_GridCaption_ValAcquistato As Long = 409000000052
    ''' <summary>
    ''' The ArtPVCont captions come in consecutive threes of Qta, QtaMisura and Val for
    ''' GiacenzaIniziale (047 to 049), Acquistato (050 to 052), Venduto (053 to 055) and Giacenza
    ''' (058 to 060). The Impegnata pair takes only two values, 056 and 057.
    ''' </summary>
    Public Const ArtPVCont_GridCaption_QtaVenduto As Long = 409000000053
    Public Const ArtPVCont_GridCaption_QtaMisuraVenduto As Long = 409000000054
    Public Const ArtPVCont_GridCaption_ValVenduto As Long = 409000000055
    Public Const ArtPVCont_GridCaption_QuantitaImpegnata As Long = 409000000056
    Public Const ArtPVCont_GridCaption_QtaMisuraImpegnata As Long = 409000000057
    Public Const ArtPVCont_GridCaption_QtaGiacenza As Long = 409000000058
    Public Const ArtPVCont_GridCaption_QtaMisuraGiacenza As Long = 409000000059
    Public Const ArtPVCont_GridCaption_ValGiacenza As Long = 409000000060

    'Caption field of griglia storicopreziprevend
    Public Const ArtStoricoPrzVend_GridCaption_DescrCausale As Long = 409000000061
    Public Const ArtStoricoPrzVend_GridCaption_DescrClusterPrezzi As Long = 409000000062
    Public Const ArtStoricoPrzVend_GridCaption_Data As Long = 409000000063
    Public Const ArtStoricoPrzVend_GridCaption_PrezzoVendIvato As Long = 409000000064
    Public Const ArtStoricoPrzVend_GridCaption_PrezzoVendIvato2 As Long = 409000000065
    Public Const ArtStoricoPrzVend_GridCaption_PrezzoVendIvato3 As Long = 409000000066
    Public Const ArtStoricoPrzVend_GridCaption_PrezzoVendIvato4 As Long = 409000000067
    Public Const ArtStoricoPrzVend_GridCaption_PrezzoVendIvato5 As Long = 409000000068
    ''' <summary>
    ''' The ArtPV captions start here at 069, under the storico heading, and run on to 082 through
    ''' the next group. A heading comment has no effect on which row a constant reads.
    ''' </summary>
    Public Const ArtPV_GridCaption_CodPV As Long = 409000000069
    Public Const ArtPV_GridCaption_DescrPV As Long = 409000000070
    Public Const ArtPV_GridCaption_ScortaMin As Long = 409000000071
    Public Const ArtPV_GridCaption_ScortaMax As Long = 409000000072

    'Caption field of griglia puntovendita
    Public Const ArtPV_GridCaption_DataUltimoOrdine As Long = 409000000073
    Public Const ArtPV_GridCaption_QtaUltimoOrdine As Long = 409000000074
    Public Const ArtPV_GridCaption_ValUltimoOrdine As Long = 409000000075
    Public Const ArtPV_GridCaption_CodFornOrd As Long = 409000000076
    Public Const ArtPV_GridCaption_DescrFornOrd As Long = 409000000077
    Public Const ArtPV_GridCaption_DataUltimoAcq As Long = 409000000078
    Public Const ArtPV_GridCaption_QtaUltimoAcq As Long = 409000000079
    ''' <summary>
    ''' Visual Basic identifiers are not case-sensitive. Callers can write this name as
    ''' ArtPV_GridCaption_ValUltimoAcq and still get 409000000080.
    ''' </summary>
    Public Const ArtPV_GridCaption_ValultimoAcq As Long = 409000000080
    Public Const ArtPV_GridCaption_CodFornAcq As Long = 409000000081
    Public Const ArtPV_GridCaption_DescrFornAcq As Long = 409000000082


    'Caption field of griglia distinteBase
    Public Const ArtDiBa_GridCaption_Codice As Long = 409000000083
    Public Const ArtDiBa_GridCaption_Descrizione As Long = 409000000084
    Public Const ArtDiBa_GridCaption_SiglaUM As Long = 409000000085
    Public Const ArtDiBa_GridCaption_Quantita As Long = 409000000086
    Public Const ArtDiBa_GridCaption_Tempo As Long = 409000000087
    Public Const ArtDiBa_GridCaption_Nota As Long = 409000000088

    'Caption field of griglia componenti distinteBase
    Public Const ArtDiBaComponente_GridCaption_Quantita As Long = 409000000089
    Public Const ArtDiBaComponente_GridCaption_Costo As Long = 409000000090
    Public Const ArtDiBaComponente_GridCaption_FLFisso As Long = 409000000091
    Public Const ArtDiBaComponente_GridCaption_Nota As Long = 409000000092
    Public Const ArtDiBaComponente_GridCaption_SiglaUM As Long = 409000000093
    Public Const ArtDiBaComponente_GridCaption_Descrizione As Long = 409000000094
    Public Const ArtDiBaComponente_GridCaption_PercScarto As Long = 409000000095
    Public Const ArtDiBaComponente_GridCaption_DescrTipo As Long = 409000000096

    'TABELLA CercaCodCassa
    Public Const CercaCodCassa_MSG_IncCodiceCassa As Long = 500000000001
    Public Const CercaCodCassa_MSG_CodiceCassaNonTrovato As Long = 500000000002

    'Caption field of griglia multi selezione
    Public Const CodCassa_GridCaption_Codice As Long = 509000000001
    Public Const CodCassa_GridCaption_Descrizione As Long = 509000000002
    Public Const CodCassa_GridCaption_NumPezzi As Long = 509000000003
    Public Const CodCassa_GridCaption_Prezzo As Long = 509000000004
    ''' <summary>
    ''' ScontoVal appears as CodCassa 509000000005, CodBilancia 519000000005 and ArtFornPrzListino
    ''' 459000000038. Each is a separate code with its own row.
    ''' </summary>
    Public Const CodCassa_GridCaption_ScontoVal As Long = 509000000005
    Public Const CodCassa_GridCaption_ScontoPerc As Long = 509000000006
    Public Const CodCassa_GridCaption_DataUltimaVend As Long = 509000000007
    Public Const CodCassa_GridCaption_DescrTipo As Long = 509000000008
    Public Const CodCassa_GridCaption_DescrStato As Long = 509000000009
    Public Const CodCassa_GridCaption_PrezzoVendPVLocale As Long = 509000000010


    'Caption field of griglia multi selezione
    Public Const CodBilancia_GridCaption_Codice As Long = 519000000001
    Public Const CodBilancia_GridCaption_CodTasto As Long = 519000000002
    Public Const CodBilancia_GridCaption_Descrizione As Long = 519000000003
    Public Const CodBilancia_GridCaption_Prezzo As Long = 519000000004
    Public Const CodBilancia_GridCaption_ScontoVal As Long = 519000000005
    Public Const CodBilancia_GridCaption_GGConservazione As Long = 519000000006
    Public Const CodBilancia_GridCaption_CodLayout As Long = 519000000007
    Public Const CodBilancia_GridCaption_Tara As Long = 519000000008
    Public Const CodBilancia_GridCaption_FLTracciabilita As Long = 519000000009
    Public Const CodBilancia_GridCaption_Varieta As Long = 519000000010
    Public Const CodBilancia_GridCaption_Origine As Long = 519000000011
    Public Const CodBilancia_GridCaption_Categoria As Long = 519000000012
    Public Const CodBilancia_GridCaption_Calibro As Long = 519000000013
    Public Const CodBilancia_GridCaption_Nota As Long = 519000000014
    Public Const CodBilancia_GridCaption_DescrStato As Long = 519000000015
    Public Const CodBilancia_GridCaption_DescrTipo As Long = 519000000016
    Public Const CodBilancia_GridCaption_DescrBancoBilancia As Long = 519000000017

    'TABELLA CercaArtForn
    Public Const ArtFornCat_TXT_Title As Long = 450000000001
    Public Const ArtFornCat_TXT_AssociatiForn As Long = 450000000002
    Public Const ArtFornCat_TXT_TuttiArt As Long = 450000000003
    Public Const ArtFornCat_MSG_SelArt As Long = 450000000004
    Public Const ArtFornCat_MSG_SelArtMultiSel As Long = 450000000005

    'TABELLA ArtForn
    Public Const CercaArtForn_MSG_SelectForn As Long = 450000000006
    Public Const CercaArtForn_MSG_InsCodArtForn As Long = 450000000007
    Public Const CercaArtForn_MSG_CodArtFornNonTrovato As Long = 450000000008

    'Caption field of griglia multi selezione
    Public Const ArtFornCat_GridCaption_CodiceCassa As Long = 459000000001
    Public Const ArtFornCat_GridCaption_CodArt As Long = 459000000002
    Public Const ArtFornCat_GridCaption_CodArtForn As Long = 459000000003
    Public Const ArtFornCat_GridCaption_CodRepartoCassa As Long = 459000000004
    Public Const ArtFornCat_GridCaption_DescrRepartoCassa As Long = 459000000005
    Public Const ArtFornCat_GridCaption_Descrizione As Long = 459000000006
    Public Const ArtFornCat_GridCaption_SiglaUnitaMisuraConf As Long = 459000000007
    Public Const ArtFornCat_GridCaption_QtaConf As Long = 459000000008
    Public Const ArtFornCat_GridCaption_PrezzoAcq As Long = 459000000009
    Public Const ArtFornCat_GridCaption_PrezzoVend As Long = 459000000010
    Public Const ArtFornCat_GridCaption_PezziCartone As Long = 459000000011
    Public Const ArtFornCat_GridCaption_DataVariazione As Long = 459000000012
    Public Const ArtFornCat_GridCaption_FLOrdinabile As Long = 459000000013
    Public Const ArtFornCat_GridCaption_PrezzoListino As Long = 459000000014
    Public Const ArtFornCat_GridCaption_DescrTipoPrezzoListino As Long = 459000000015
    ''' <summary>
    ''' ArtForn_GridCaption_CodArtForn is 018, while ArtFornCat_GridCaption_CodArtForn is 003. The
    ''' same name part under another prefix is another code.
    ''' </summary>
    Public Const ArtForn_GridCaption_CodForn As Long = 459000000016
    Public Const ArtForn_GridCaption_DescrForn As Long = 459000000017
    Public Const ArtForn_GridCaption_CodArtForn As Long = 459000000018
    Public Const ArtForn_GridCaption_PezziCartone As Long = 459000000019
    Public Const ArtForn_GridCaption_FLattivo As Long = 459000000020
    Public Const ArtFornPV_GridCaption_FLOrdinabile As Long = 459000000021
    Public Const ArtFornPV_GridCaption_DataNPO As Long = 459000000022
    Public Const ArtFornPV_GridCaption_CodDepositoForn As Long = 459000000023
    Public Const ArtFornPV_GridCaption_DescrDepositoForn As Long = 459000000024
    Public Const ArtFornPV_GridCaption_CodPV As Long = 459000000025
    Public Const ArtFornPV_GridCaption_DescrPV As Long = 459000000026

    'Caption griglia elenco prezzi listino fornitori articolo
    Public Const ArtFornPrzListino_GridCaption_CodForn As Long = 459000000027
    Public Const ArtFornPrzListino_GridCaption_DescrForn As Long = 459000000028
    Public Const ArtFornPrzListino_GridCaption_CodArtForn As Long = 459000000029
    Public Const ArtFornPrzListino_GridCaption_CodClusterPrezzi As Long = 459000000030
    Public Const ArtFornPrzListino_GridCaption_DescrClusterPrezzi As Long = 459000000031
    Public Const ArtFornPrzListino_GridCaption_DescrTipo As Long = 459000000032
    Public Const ArtFornPrzListino_GridCaption_Prezzo As Long = 459000000033
    Public Const ArtFornPrzListino_GridCaption_DataInizioValidita As Long = 459000000034
    Public Const ArtFornPrzListino_GridCaption_DataFineValidita As Long = 459000000035
    Public Const ArtFornPrzListino_GridCaption_CostoAggVal As Long = 459000000036
    Public Const ArtFornPrzListino_GridCaption_CostoAggPerc As Long = 459000000037
    Public Const ArtFornPrzListino_GridCaption_ScontoVal As Long = 459000000038
    Public Const ArtFornPrzListino_GridCaption_ScontoPerc As Long = 459000000039
    Public Const ArtFornPrzListino_GridCaption_PrezzoNetto As Long = 459000000040
    Public Const ArtFornPrzListino_GridCaption_Nota As Long = 459000000041

    'TABELLA DocAcq
    Public Const DocAcq_MSG_Edit As Long = 810000000001
    Public Const DocAcq_MSG_Read As Long = 810000000002
    Public Const DocAcq_MSG_Del As Long = 810000000003
    Public Const DocAcq_QST_Del As Long = 810000000004
    Public Const DocAcq_MSG_DelEnd As Long = 810000000005
    Public Const DocAcq_MSG_NoDel As Long = 810000000006
    Public Const DocAcq_MSG_Import As Long = 810000000007
    Public Const DocAcq_MSG_ImportDescrOp As Long = 810000000008
    Public Const DocAcq_MSG_ImportEnd As Long = 810000000009
    Public Const DocAcq_MSG_FornObbligatorio As Long = 810000000011
    Public Const DocAcq_MSG_PVObbligatorio As Long = 810000000012
    ''' <summary>
    ''' 018 resumes the DocAcq count after DocAcqRiga's 013 to 017. The ERR and MSG names from here
    ''' to 033 share that run.
    ''' </summary>
    Public Const DocAcq_ERR_Import As Long = 810000000018
    Public Const DocAcq_ERR_TipoDoc As Long = 810000000019
    Public Const DocAcq_ERR_NumDoc As Long = 810000000020
    Public Const DocAcq_ERR_DataDoc As Long = 810000000021
    Public Const DocAcq_ERR_DataMovDoc As Long = 810000000022
    Public Const DocAcq_ERR_DuplicateDoc As Long = 810000000023
    Public Const DocAcq_MSG_DocSalvato As Long = 810000000024
    Public Const DocAcq_MSG_ExportExcel As Long = 810000000025
    Public Const DocAcq_ERR_ExportExcel As Long = 810000000026
    Public Const DocAcq_TXT_ExportExcel As Long = 810000000027
    Public Const DocAcq_TXT_ExportExcel2 As Long = 810000000028
    Public Const DocAcq_TXT_ExportExcel3 As Long = 810000000029
    Public Const DocAcq_ERR_PrintDoc As Long = 810000000030
    Public Const DocAcq_ERR_PrintDoc2 As Long = 810000000031
    Public Const DocAcq_ERR_PrintDoc3 As Long = 810000000032
    Public Const DocAcq_MSG_MustSave As Long = 810000000033


    'TABELLA DocAcqRiga
    Public Const DocAcqRiga_MSG_Edit As Long = 810000000013
    Public Const DocAcqRiga_MSG_Del As Long = 810000000014
    Public Const DocAcqRiga_QST_Del As Long = 810000000015
    Public Const DocAcqRiga_QST_Del2 As Long = 810000000016
    Public Const DocAcqRiga_ERR_AddRow As Long = 810000000017
    ''' <summary>
    ''' DocAcqRiga resumes at 036, after DocAcq_MSG_MustSave at 033, and runs to
    ''' DocAcqRiga_ERR_Valore at 043.
    ''' </summary>
    Public Const DocAcqRiga_ERR_CodArtForn As Long = 810000000036
    Public Const DocAcqRiga_ERR_PezziCartone As Long = 810000000037
    Public Const DocAcqRiga_ERR_Quantita As Long = 810000000038
    Public Const DocAcqRiga_ERR_QtaMisura As Long = 810000000039
    Public Const DocAcqRiga_ERR_CostoArt As Long = 810000000040
    Public Const DocAcqRiga_ERR_ArtNONAssociato As Long = 810000000041
    Public Const DocAcqRiga_ERR_Descrizione As Long = 810000000042
    Public Const DocAcqRiga_ERR_Valore As Long = 810000000043

    'TABELLA DocAcqElenco
    Public Const DocAcqElenco_MSG_SelDoc As Long = 810000000047

    'Caption field of griglia multi selezione per ordini fornitori
    Public Const DocAcq_GridCaption_DescrTipo As Long = 819000000001
    Public Const DocAcq_GridCaption_DescrStato As Long = 819000000002
    Public Const DocAcq_GridCaption_Numero As Long = 819000000003
    Public Const DocAcq_GridCaption_Data As Long = 819000000004
    Public Const DocAcq_GridCaption_FLMultiFornitore As Long = 819000000005
    Public Const DocAcq_GridCaption_FLTrasmesso As Long = 819000000006
    Public Const DocAcq_GridCaption_DataTrasmissione As Long = 819000000007
    Public Const DocAcq_GridCaption_CodPV As Long = 819000000008
    Public Const DocAcq_GridCaption_CodForn As Long = 819000000009
    Public Const DocAcq_GridCaption_DescrPV As Long = 819000000010
    Public Const DocAcq_GridCaption_DescrForn As Long = 819000000011
    Public Const DocAcq_GridCaption_Imponibile As Long = 819000000012
    Public Const DocAcq_GridCaption_Imposta As Long = 819000000013
    Public Const DocAcq_GridCaption_Totale As Long = 819000000014

    'Caption field of griglia multi selezione per Righe doc ordini fornitori
    Public Const DocAcq_GridCaption_FLMultiForn As Long = 819000000015
    Public Const DocAcq_GridCaption_CodArt As Long = 819000000016
    Public Const DocAcq_GridCaption_CodArtForn As Long = 819000000017
    Public Const DocAcq_GridCaption_CodVendita As Long = 819000000018
    Public Const DocAcq_GridCaption_CodLetturaTerm As Long = 819000000019
    Public Const DocAcq_GridCaption_QtaConf As Long = 819000000020
    Public Const DocAcq_GridCaption_Descrizione As Long = 819000000021
    Public Const DocAcq_GridCaption_PezziCartone As Long = 819000000022
    Public Const DocAcq_GridCaption_AliquotaIVA As Long = 819000000023
    Public Const DocAcq_GridCaption_FLOrdinabile As Long = 819000000024
    Public Const DocAcq_GridCaption_SiglaUnitaMisura As Long = 819000000025
    Public Const DocAcq_GridCaption_SiglaUnitaMisuraAcq As Long = 819000000026
    Public Const DocAcq_GridCaption_Costo As Long = 819000000027
    Public Const DocAcq_GridCaption_CostoAggVal As Long = 819000000028
    Public Const DocAcq_GridCaption_CostoAggPerc As Long = 819000000029
    Public Const DocAcq_GridCaption_ScontoVal As Long = 819000000030
    Public Const DocAcq_GridCaption_ScontoPerc As Long = 819000000031
    Public Const DocAcq_GridCaption_ScontoMerce As Long = 819000000032
    Public Const DocAcq_GridCaption_CostoNettoSconti As Long = 819000000033
    Public Const DocAcq_GridCaption_Quantita As Long = 819000000034
    Public Const DocAcq_GridCaption_QtaMisura As Long = 819000000035
    Public Const DocAcq_GridCaption_Importo As Long = 819000000036
    Public Const DocAcq_GridCaption_FLOrdDeposito As Long = 819000000037
    Public Const DocAcq_GridCaption_FLOmaggio As Long = 819000000038
    Public Const DocAcq_GridCaption_DataUltimoAcq As Long = 819000000039
    Public Const DocAcq_GridCaption_QtaUltimoAcq As Long = 819000000040
    Public Const DocAcq_GridCaption_ValUltimoAcq As Long = 819000000041
    Public Const DocAcq_GridCaption_CostoUnitarioUltimoAcq As Long = 819000000042
    Public Const DocAcq_GridCaption_CodFornUltimoAcq As Long = 819000000043
    Public Const DocAcq_GridCaption_DescrFornUltimoAcq As Long = 819000000044

    'Caption field of griglia multi selezione per Giacenza articolo magazzino
    Public Const DocAcq_GridCaption_CodRepartoCassa As Long = 819000000045
    Public Const DocAcq_GridCaption_CodCategoria As Long = 819000000046
    Public Const DocAcq_GridCaption_CodClasse As Long = 819000000047
    Public Const DocAcq_GridCaption_CodSottoClasse As Long = 819000000048
    Public Const DocAcq_GridCaption_DescrCategoria As Long = 819000000049
    Public Const DocAcq_GridCaption_DescrClasse As Long = 819000000050
    Public Const DocAcq_GridCaption_DescrSottoClasse As Long = 819000000051
    Public Const DocAcq_GridCaption_DescrRepartoCassa As Long = 819000000052
    Public Const DocAcq_GridCaption_DescrProduttore As Long = 819000000053
    Public Const DocAcq_GridCaption_QtaGiacenza As Long = 819000000054
    Public Const DocAcq_GridCaption_QtaMisuraGiacenza As Long = 819000000055
    Public Const DocAcq_GridCaption_QtaGiacenzaDeposito As Long = 819000000056
    Public Const DocAcq_GridCaption_FLStampaEtichettaScaffale As Long = 819000000057
    Public Const DocAcq_GridCaption_FLStampaEtichettaProdotto As Long = 819000000058
    Public Const DocAcq_GridCaption_NumRigaListino As Long = 819000000059
    Public Const DocAcq_GridCaption_DescrArtForn As Long = 819000000060
    Public Const DocAcq_GridCaption_CostoUnitarioNettoSconti As Long = 819000000061

    'TABELLA DocVend
    Public Const DocVend_RigaNotaImportDoc As Long = 850000000001

#End Region

#Region " TPTouch Constants "
    ''' <summary>
    ''' These are 14-digit codes in the 90000000000000 block. Declaration order is not value order:
    ''' 044 follows 040, 056 to 061 follow 043, and 081 follows 053. Only the value ties a constant
    ''' to its table row.
    ''' </summary>
    Public Const TPTouch_MSG_OpNonAmmessa As Long = 90000000000001
    ''' <summary>
    ''' Checked value by value, the TPTouch constants cover every number from 1 to 81 exactly once.
    ''' The out-of-order declarations hide no repeats.
    ''' </summary>
    Public Const TPTouch_MSG_SequenzaErrata As Long = 90000000000002
    Public Const TPTouch_MSG_ValNonAmmesso As Long = 90000000000003
    Public Const TPTouch_TXT_ScontoPercArt As Long = 90000000000004
    Public Const TPTouch_TXT_ScontoValArt As Long = 90000000000005
    Public Const TPTouch_TXT_ScontoValSubtot As Long = 90000000000006
    Public Const TPTouch_TXT_ScontoPercSubtot As Long = 90000000000007
    Public Const TPTouch_TXT_NPezzi As Long = 90000000000008
    Public Const TPTouch_TXT_Transazione As Long = 90000000000009
    Public Const TPTouch_TXT_DataScFisc As Long = 90000000000010
    Public Const TPTouch_TXT_SubTotale As Long = 90000000000011
    Public Const TPTouch_TXT_CassaChiusa As Long = 90000000000012
    Public Const TPTouch_TXT_AperturaOperatore As Long = 90000000000013
    Public Const TPTouch_TXT_ChiusuraOperatore As Long = 90000000000014
    Public Const TPTouch_ERR_CodePwdErrati As Long = 90000000000015
    Public Const TPTouch_TXT_OperatoreAttivo As Long = 90000000000016
    Public Const TPTouch_TXT_CassaAperta As Long = 90000000000017
    Public Const TPTouch_ERR_QtaMisuraTroppiDecimali As Long = 90000000000018
    Public Const TPTouch_ERR_ArticoloNonTrovato As Long = 90000000000019
    Public Const TPTouch_ERR_ArticoloSenzaPrzVend As Long = 90000000000020
    Public Const TPTouch_ERR_ArticoloNonVendibile As Long = 90000000000021
    Public Const TPTouch_ERR_RigaVendNonTrovata As Long = 90000000000022
    Public Const TPTouch_TXT_Reso As Long = 90000000000023
    Public Const TPTouch_TXT_InizioReso As Long = 90000000000024
    Public Const TPTouch_TXT_FineReso As Long = 90000000000025
    Public Const TPTouch_ERR_ScontrinoNonTrovato As Long = 90000000000026
    Public Const TPTouch_TXT_ClienteFatt As Long = 90000000000027
    Public Const TPTouch_TXT_Totale As Long = 90000000000028
    Public Const TPTouch_TXT_Resto As Long = 90000000000029
    Public Const TPTouch_TXT_Rientri As Long = 90000000000030
    Public Const TPTouch_ERR_ImportoPagNonAmmesso As Long = 90000000000031
    Public Const TPTouch_TXT_AnnulloScontrino As Long = 90000000000032
    Public Const TPTouch_TXT_ScontrinoAnnullato As Long = 90000000000033
    Public Const TPTouch_TXT_SospendiScontrino As Long = 90000000000034
    Public Const TPTouch_TXT_ScontrinoSospeso As Long = 90000000000035
    ''' <summary>
    ''' The Tender_ constants run in order from 036 to 040. Tender_Rientri then takes 044, so it is
    ''' declared beside them but numbered apart.
    ''' </summary>
    Public Const TPTouch_TXT_Tender_Contanti As Long = 90000000000036
    Public Const TPTouch_TXT_Tender_CartaCredito As Long = 90000000000037
    Public Const TPTouch_TXT_Tender_Assegno As Long = 90000000000038
    Public Const TPTouch_TXT_Tender_BuoniPasto As Long = 90000000000039
    Public Const TPTouch_TXT_Tender_Credito As Long = 90000000000040
    Public Const TPTouch_TXT_Tender_Rientri As Long = 90000000000044
    ''' <summary>
    ''' Pagamento is 041, lower than Tender_Rientri declared just above it. The order of
    ''' declarations gives no guide to the next free value.
    ''' </summary>
    Public Const TPTouch_TXT_Pagamento As Long = 90000000000041
    Public Const TPTouch_TXT_Modificatori As Long = 90000000000043
    ''' <summary>
    ''' The Mod_ constants take 056 to 060 and FunzioniOperatore takes 061. In value, these come
    ''' after the 042 to 055 declared below them.
    ''' </summary>
    Public Const TPTouch_TXT_Mod_ScontoPercArt As Long = 90000000000056
    Public Const TPTouch_TXT_Mod_ScontoValArt As Long = 90000000000057
    Public Const TPTouch_TXT_Mod_ScontoPercSubTot As Long = 90000000000058
    Public Const TPTouch_TXT_Mod_ScontoValSubTot As Long = 90000000000059
    Public Const TPTouch_TXT_Mod_Reso As Long = 90000000000060
    Public Const TPTouch_TXT_FunzioniOperatore As Long = 90000000000061
    Public Const TPTouch_TXT_Operatore As Long = 90000000000042
    Public Const TPTouch_TXT_Correttore As Long = 90000000000045
    Public Const TPTouch_TXT_VisualizzaPrezzo As Long = 90000000000046
    Public Const TPTouch_TXT_ApriCassetto As Long = 90000000000047
    Public Const TPTouch_TXT_Spegni As Long = 90000000000048
    Public Const TPTouch_TXT_OrdineCliente As Long = 90000000000049
    Public Const TPTouch_TXT_Fattura As Long = 90000000000050
    Public Const TPTouch_TXT_CercaArticolo As Long = 90000000000051
    Public Const TPTouch_TXT_ChiusuraFiscale As Long = 90000000000052
    Public Const TPTouch_TXT_RiprendiScontrino As Long = 90000000000053
    ''' <summary>
    ''' RistampaUltimoScontrino is 081, the highest TPTouch value, even though it is declared
    ''' between 053 and 054.
    ''' </summary>
    Public Const TPTouch_TXT_RistampaUltimoScontrino As Long = 90000000000081
    Public Const TPTouch_TXT_CercaClienteFatt As Long = 90000000000054
    Public Const TPTouch_TXT_ScontrinoCortesia As Long = 90000000000055
    Public Const TPTouch_TXT_InfoScontrinoParlante As Long = 90000000000062
    Public Const TPTouch_TXT_Pezzi As Long = 90000000000063
    Public Const TPTouch_TXT_TotaleVendite As Long = 90000000000064
    Public Const TPTouch_TXT_TotaleRientri As Long = 90000000000065
    ''' <summary>
    ''' MSG_PasswordAmministrativa is 066 and TXT_PasswordAmministrativa is 080. They differ only in
    ''' the MSG and TXT part of the name, and each maps to its own row.
    ''' </summary>
    Public Const TPTouch_MSG_PasswordAmministrativa As Long = 90000000000066
    Public Const TPTouch_TXT_ConfermaEOD As Long = 90000000000067
    Public Const TPTouch_TXT_PasswordErrata As Long = 90000000000068
    Public Const TPTouch_TXT_ChiudereOperatore As Long = 90000000000069
    Public Const TPTouch_ERR_ScontrinoNoRigheVend As Long = 90000000000070
    Public Const TPTouch_TXT_Cliente As Long = 90000000000071
    Public Const TPTouch_TXT_CodiceFiscale As Long = 90000000000072
    Public Const TPTouch_TXT_PartitaIVA As Long = 90000000000073
    Public Const TPTouch_TXT_Correzione As Long = 90000000000074
    Public Const TPTouch_TXT_ArticoliMaster As Long = 90000000000075
    Public Const TPTouch_TXT_CambiaImportoRiga As Long = 90000000000076
    Public Const TPTouch_MSG_CambiaImportoRiga As Long = 90000000000077
    Public Const TPTouch_TXT_Categorie As Long = 90000000000078
    Public Const TPTouch_TXT_InfoFinanziarie As Long = 90000000000079
    ''' <summary>
    ''' 080 ends the run from 062. Only RistampaUltimoScontrino, at 081, is higher in the TPTouch
    ''' block.
    ''' </summary>
    Public Const TPTouch_TXT_PasswordAmministrativa As Long = 90000000000080

#End Region

#Region " TPPosMenu - TPPos_MenuLocString "
    ''' <summary>
    ''' Menu texts take the 9002 block, numbered 001 to 115 without gaps.
    ''' </summary>
    Public Const TPPosMenu_TXT_Base As Long = 90020000000001
    Public Const TPPosMenu_TXT_PuntiVendita As Long = 90020000000002
    Public Const TPPosMenu_TXT_AlberoMerc As Long = 90020000000003
    Public Const TPPosMenu_TXT_AliquoteIVA As Long = 90020000000004
    Public Const TPPosMenu_TXT_GruppiArticoli As Long = 90020000000005
    Public Const TPPosMenu_TXT_ComposizioniArticoli As Long = 90020000000006
    Public Const TPPosMenu_TXT_ProvenienzeArticoli As Long = 90020000000007
    Public Const TPPosMenu_TXT_ClientiFatt As Long = 90020000000008
    Public Const TPPosMenu_TXT_Produttori As Long = 90020000000009
    Public Const TPPosMenu_TXT_Fornitori As Long = 90020000000010
    Public Const TPPosMenu_TXT_SchemiPagamentoFornitore As Long = 90020000000011
    Public Const TPPosMenu_TXT_EOD_Casse As Long = 90020000000012
    Public Const TPPosMenu_TXT_Casse As Long = 90020000000013
    Public Const TPPosMenu_TXT_Bilance As Long = 90020000000014
    Public Const TPPosMenu_TXT_RepartiCassa As Long = 90020000000015
    Public Const TPPosMenu_TXT_Cassieri As Long = 90020000000016
    Public Const TPPosMenu_TXT_InitialLoadCasse As Long = 90020000000017
    Public Const TPPosMenu_TXT_BanchiBilancia As Long = 90020000000018
    Public Const TPPosMenu_TXT_InitialLoadBilance As Long = 90020000000019
    Public Const TPPosMenu_TXT_Produzione As Long = 90020000000020
    Public Const TPPosMenu_TXT_RepartiProduzione As Long = 90020000000021
    Public Const TPPosMenu_TXT_MagazziniProduzione As Long = 90020000000022
    Public Const TPPosMenu_TXT_OperatoriProduzione As Long = 90020000000023
    Public Const TPPosMenu_TXT_ComponentiDistintaBase As Long = 90020000000024
    Public Const TPPosMenu_TXT_AssortimentoMagProd As Long = 90020000000025
    Public Const TPPosMenu_TXT_ManageArt As Long = 90020000000026
    Public Const TPPosMenu_TXT_LayoutEtichette As Long = 90020000000027
    Public Const TPPosMenu_TXT_Articoli As Long = 90020000000028
    Public Const TPPosMenu_TXT_FastInsArt As Long = 90020000000029
    Public Const TPPosMenu_TXT_MergeArt As Long = 90020000000030
    Public Const TPPosMenu_TXT_ArtsNonTrattati As Long = 90020000000031
    Public Const TPPosMenu_TXT_TPTermImportVarPrz As Long = 90020000000032
    Public Const TPPosMenu_TXT_Offerte As Long = 90020000000033
    Public Const TPPosMenu_TXT_GestPrzVendListinoForn As Long = 90020000000034
    Public Const TPPosMenu_TXT_VarArt As Long = 90020000000035
    Public Const TPPosMenu_TXT_GiacenzeArtPuntiVendita As Long = 90020000000036
    Public Const TPPosMenu_TXT_Docs As Long = 90020000000037
    Public Const TPPosMenu_TXT_Inventari As Long = 90020000000038
    Public Const TPPosMenu_TXT_DocProduzione As Long = 90020000000039
    Public Const TPPosMenu_TXT_DocRettifica As Long = 90020000000040
    Public Const TPPosMenu_TXT_DocTrasfMerci As Long = 90020000000041
    Public Const TPPosMenu_TXT_DocOrdini As Long = 90020000000042
    ''' <summary>
    ''' DocVend_Ordini is 043 and DocAcq_Ordini is 044. TPPosMenu_TXT_DocVend at 066 and
    ''' TPPosMenu_TXT_DocAcq at 067 are separate codes again.
    ''' </summary>
    Public Const TPPosMenu_TXT_DocVend_Ordini As Long = 90020000000043
    Public Const TPPosMenu_TXT_DocAcq_Ordini As Long = 90020000000044
    Public Const TPPosMenu_TXT_DocAcquisto As Long = 90020000000045
    Public Const TPPosMenu_TXT_DocAcq_DDT_Fatture_Resi_NoteCredito As Long = 90020000000046
    Public Const TPPosMenu_TXT_ScadenzarioPagamentiFornitore As Long = 90020000000047
    Public Const TPPosMenu_TXT_DocVendita As Long = 90020000000048
    Public Const TPPosMenu_TXT_DocVend_DDT_Fatture As Long = 90020000000049
    Public Const TPPosMenu_TXT_Scontrini As Long = 90020000000050
    Public Const TPPosMenu_TXT_TPTermImportDoc As Long = 90020000000051
    Public Const TPPosMenu_TXT_Loyalty As Long = 90020000000052
    Public Const TPPosMenu_TXT_RaccolteFidelity As Long = 90020000000053
    Public Const TPPosMenu_TXT_ClientiFidelity As Long = 90020000000054
    Public Const TPPosMenu_TXT_FidelityCards As Long = 90020000000055
    Public Const TPPosMenu_TXT_Reports As Long = 90020000000056
    Public Const TPPosMenu_TXT_EtichetteScaffale As Long = 90020000000057
    Public Const TPPosMenu_TXT_EtichetteProdotto As Long = 90020000000058
    Public Const TPPosMenu_TXT_ReportMagazzino As Long = 90020000000059
    Public Const TPPosMenu_TXT_ReportVendite As Long = 90020000000060
    Public Const TPPosMenu_TXT_ReporLoyalty As Long = 90020000000061
    Public Const TPPosMenu_TXT_Exports As Long = 90020000000062
    Public Const TPPosMenu_TXT_ExportInfoscan As Long = 90020000000063
    Public Const TPPosMenu_TXT_ExportVenditeArtMargine As Long = 90020000000064
    Public Const TPPosMenu_TXT_ShowHistoryVersion As Long = 90020000000065
    Public Const TPPosMenu_TXT_DocVend As Long = 90020000000066
    Public Const TPPosMenu_TXT_DocAcq As Long = 90020000000067
    Public Const TPPosMenu_TXT_NewRow As Long = 90020000000068
    Public Const TPPosMenu_TXT_NewRowArticolo As Long = 90020000000069
    Public Const TPPosMenu_TXT_NewRowValorizzata As Long = 90020000000070
    Public Const TPPosMenu_TXT_NewRowNota As Long = 90020000000071
    Public Const TPPosMenu_TXT_NewRowArtCodiceArt As Long = 90020000000072
    Public Const TPPosMenu_TXT_NewRowArtCodiceCassa As Long = 90020000000073
    Public Const TPPosMenu_TXT_NewRowArtCodArtForn As Long = 90020000000074
    Public Const TPPosMenu_TXT_NewRowArtCatalogo As Long = 90020000000075
    Public Const TPPosMenu_TXT_NewRowNewArt As Long = 90020000000076
    Public Const TPPosMenu_TXT_EditRow As Long = 90020000000077
    Public Const TPPosMenu_TXT_DelRow As Long = 90020000000078
    Public Const TPPosMenu_TXT_Save As Long = 90020000000079
    Public Const TPPosMenu_TXT_PrintDoc As Long = 90020000000080
    Public Const TPPosMenu_TXT_ImportTerm As Long = 90020000000081
    Public Const TPPosMenu_TXT_ImportDoc As Long = 90020000000082
    Public Const TPPosMenu_TXT_ExportExcel As Long = 90020000000083
    ''' <summary>
    ''' TPPosMenu_TXT_Chiudi is 90020000000084 and TPPosLabel_TXT_Chiudi is 90030000000122. The name
    ''' part is the same, but the blocks differ and so do the rows read.
    ''' </summary>
    Public Const TPPosMenu_TXT_Chiudi As Long = 90020000000084
    Public Const TPPosMenu_TXT_Import As Long = 90020000000085
    Public Const TPPosMenu_TXT_SelectAll As Long = 90020000000086
    Public Const TPPosMenu_TXT_InvertSelect As Long = 90020000000087
    Public Const TPPosMenu_TXT_UnselectAll As Long = 90020000000088
    Public Const TPPosMenu_TXT_Conferma As Long = 90020000000089
    Public Const TPPosMenu_TXT_Select As Long = 90020000000090
    ''' <summary>
    ''' The New entries form two runs, 091 to 096 and 104 to 110. Between them, 097 to 103 hold
    ''' Edit, Del, Visualizza, Copia, Aggiorna, GeneraEAN and GeneraPLUBreve.
    ''' </summary>
    Public Const TPPosMenu_TXT_New As Long = 90020000000091
    Public Const TPPosMenu_TXT_NewDDT As Long = 90020000000092
    Public Const TPPosMenu_TXT_NewFattAccompagnatoria As Long = 90020000000093
    Public Const TPPosMenu_TXT_NewFatturaDifferita As Long = 90020000000094
    Public Const TPPosMenu_TXT_NewResoMerce As Long = 90020000000095
    Public Const TPPosMenu_TXT_NewNotaCredito As Long = 90020000000096
    Public Const TPPosMenu_TXT_Edit As Long = 90020000000097
    Public Const TPPosMenu_TXT_Del As Long = 90020000000098
    Public Const TPPosMenu_TXT_Visualizza As Long = 90020000000099
    Public Const TPPosMenu_TXT_Copia As Long = 90020000000100
    Public Const TPPosMenu_TXT_Aggiorna As Long = 90020000000101
    Public Const TPPosMenu_TXT_GeneraEAN As Long = 90020000000102
    Public Const TPPosMenu_TXT_GeneraPLUBreve As Long = 90020000000103
    Public Const TPPosMenu_TXT_NewEAN As Long = 90020000000104
    Public Const TPPosMenu_TXT_NewPLU As Long = 90020000000105
    Public Const TPPosMenu_TXT_NewBilanciaImporto As Long = 90020000000106
    Public Const TPPosMenu_TXT_NewBilanciaPeso As Long = 90020000000107
    Public Const TPPosMenu_TXT_NewEANCartone As Long = 90020000000108
    Public Const TPPosMenu_TXT_NewAlfa As Long = 90020000000109
    Public Const TPPosMenu_TXT_NewPremioFidelity As Long = 90020000000110
    Public Const TPPosMenu_TXT_Set As Long = 90020000000111
    Public Const TPPosMenu_TXT_GestPrzVend As Long = 90020000000112
    Public Const TPPosMenu_TXT_RepartiStatistici As Long = 90020000000113
    Public Const TPPosMenu_TXT_SchemiPagamentoClienteFatt As Long = 90020000000114
    ''' <summary>
    ''' SchemiPAgamento is its own constant at 115, apart from SchemiPagamentoFornitore at 011 and
    ''' SchemiPagamentoClienteFatt at 114. Because Visual Basic ignores case, it can also be written
    ''' SchemiPagamento.
    ''' </summary>
    Public Const TPPosMenu_TXT_SchemiPAgamento As Long = 90020000000115

#End Region

#Region " TPPosLabel - TPPos_LabelLocString "
    ''' <summary>
    ''' Label texts take the 9003 block. In this file the numbering starts at 011.
    ''' </summary>
    Public Const TPPosLabel_TXT_NumDoc As Long = 90030000000011
    Public Const TPPosLabel_TXT_TipoDoc As Long = 90030000000012
    Public Const TPPosLabel_TXT_DataDoc As Long = 90030000000013
    Public Const TPPosLabel_TXT_StatoDoc As Long = 90030000000014
    ''' <summary>
    ''' CodiceArt is 015 and Codice is 067. The shorter name reads a different row from the longer
    ''' one.
    ''' </summary>
    Public Const TPPosLabel_TXT_CodiceArt As Long = 90030000000015
    Public Const TPPosLabel_TXT_CodiceCassa As Long = 90030000000016
    Public Const TPPosLabel_TXT_PLUBilancia As Long = 90030000000017
    Public Const TPPosLabel_TXT_CodArtForn As Long = 90030000000018
    Public Const TPPosLabel_TXT_Reparto As Long = 90030000000019
    Public Const TPPosLabel_TXT_Categoria As Long = 90030000000020
    Public Const TPPosLabel_TXT_Classe As Long = 90030000000021
    Public Const TPPosLabel_TXT_SottoClasse As Long = 90030000000022
    Public Const TPPosLabel_TXT_PuntoVendita As Long = 90030000000023
    Public Const TPPosLabel_TXT_Fornitore As Long = 90030000000024
    Public Const TPPosLabel_TXT_Produttore As Long = 90030000000025
    Public Const TPPosLabel_TXT_Codifiche As Long = 90030000000026
    Public Const TPPosLabel_TXT_Classificazioni As Long = 90030000000027
    Public Const TPPosLabel_TXT_Associazioni As Long = 90030000000028
    Public Const TPPosLabel_TXT_CeDi As Long = 90030000000029
    Public Const TPPosLabel_TXT_Pagamento As Long = 90030000000030
    Public Const TPPosLabel_TXT_Numero As Long = 90030000000031
    Public Const TPPosLabel_TXT_Data As Long = 90030000000032
    Public Const TPPosLabel_TXT_DataMov As Long = 90030000000033
    Public Const TPPosLabel_TXT_Stato As Long = 90030000000034
    Public Const TPPosLabel_TXT_Nota As Long = 90030000000035
    Public Const TPPosLabel_TXT_DocRif As Long = 90030000000036
    Public Const TPPosLabel_TXT_CostoAggVal As Long = 90030000000037
    Public Const TPPosLabel_TXT_CostoAggPerc As Long = 90030000000038
    Public Const TPPosLabel_TXT_ScontoVal As Long = 90030000000039
    Public Const TPPosLabel_TXT_ScontoPerc As Long = 90030000000040
    Public Const TPPosLabel_TXT_Valore As Long = 90030000000041
    Public Const TPPosLabel_TXT_Percentuale As Long = 90030000000042
    Public Const TPPosLabel_TXT_AliquotaIVA As Long = 90030000000043
    Public Const TPPosLabel_TXT_TestataDocumento As Long = 90030000000044
    Public Const TPPosLabel_TXT_PiedeDocumento As Long = 90030000000045
    Public Const TPPosLabel_TXT_Totali As Long = 90030000000046
    Public Const TPPosLabel_TXT_Merce As Long = 90030000000047
    Public Const TPPosLabel_TXT_CostiSconti As Long = 90030000000048
    Public Const TPPosLabel_TXT_SpeseTrasp As Long = 90030000000049
    Public Const TPPosLabel_TXT_Imponibile As Long = 90030000000050
    Public Const TPPosLabel_TXT_Imposta As Long = 90030000000051
    ''' <summary>
    ''' TPPosLabel_TXT_Totale is 90030000000052 and TPTouch_TXT_Totale is 90000000000028. The suffix
    ''' is the same but the rows are separate.
    ''' </summary>
    Public Const TPPosLabel_TXT_Totale As Long = 90030000000052
    Public Const TPPosLabel_TXT_PezziCartone As Long = 90030000000053
    Public Const TPPosLabel_TXT_UnitaMisuraAcq As Long = 90030000000054
    Public Const TPPosLabel_TXT_Quantita As Long = 90030000000055
    Public Const TPPosLabel_TXT_QtaMisura As Long = 90030000000056
    Public Const TPPosLabel_TXT_Costo As Long = 90030000000057
    Public Const TPPosLabel_TXT_ScontoMerce As Long = 90030000000058
    Public Const TPPosLabel_TXT_Omaggio As Long = 90030000000059
    Public Const TPPosLabel_TXT_CostoNetto As Long = 90030000000060
    Public Const TPPosLabel_TXT_Prev As Long = 90030000000061
    Public Const TPPosLabel_TXT_Next As Long = 90030000000062
    Public Const TPPosLabel_TXT_Annulla As Long = 90030000000063
    ''' <summary>
    ''' Articolo at 064 and Articoli at 075 differ only in the last letter. NonTrattato at 066 and
    ''' NonTrattati at 076 follow the same pattern.
    ''' </summary>
    Public Const TPPosLabel_TXT_Articolo As Long = 90030000000064
    Public Const TPPosLabel_TXT_DaVerificate As Long = 90030000000065
    Public Const TPPosLabel_TXT_NonTrattato As Long = 90030000000066
    Public Const TPPosLabel_TXT_Codice As Long = 90030000000067
    Public Const TPPosLabel_TXT_Descrizione As Long = 90030000000068
    Public Const TPPosLabel_TXT_Pagina As Long = 90030000000069
    Public Const TPPosLabel_TXT_Utente As Long = 90030000000070
    Public Const TPPosLabel_TXT_Password As Long = 90030000000071
    Public Const TPPosLabel_TXT_CloseProgramConfirm As Long = 90030000000072
    Public Const TPPosLabel_TXT_Ordinamento As Long = 90030000000073
    Public Const TPPosLabel_TXT_GruppoArt As Long = 90030000000074
    Public Const TPPosLabel_TXT_Articoli As Long = 90030000000075
    Public Const TPPosLabel_TXT_NonTrattati As Long = 90030000000076
    Public Const TPPosLabel_TXT_DocumentiMag As Long = 90030000000077
    Public Const TPPosLabel_TXT_DocumentoMag As Long = 90030000000078
    Public Const TPPosLabel_TXT_RigaDocArt As Long = 90030000000079
    Public Const TPPosLabel_TXT_RigaDocVal As Long = 90030000000080
    Public Const TPPosLabel_TXT_RigaDocNota As Long = 90030000000081
    Public Const TPPosLabel_TXT_DocAcqList As Long = 90030000000082
    Public Const TPPosLabel_TXT_DescrBreve As Long = 90030000000083
    Public Const TPPosLabel_TXT_Caratteristiche As Long = 90030000000084
    Public Const TPPosLabel_TXT_Posizionamento As Long = 90030000000085
    Public Const TPPosLabel_TXT_Stagionalita As Long = 90030000000086
    Public Const TPPosLabel_TXT_UnitaMisuraConf As Long = 90030000000087
    Public Const TPPosLabel_TXT_QtaConf As Long = 90030000000088
    Public Const TPPosLabel_TXT_Composizione As Long = 90030000000089
    Public Const TPPosLabel_TXT_Provenienza As Long = 90030000000090
    Public Const TPPosLabel_TXT_EvidenziaDocAcq As Long = 90030000000091
    Public Const TPPosLabel_TXT_LayoutEtichette As Long = 90030000000092
    Public Const TPPosLabel_TXT_LayoutEtichettaNormali As Long = 90030000000093
    Public Const TPPosLabel_TXT_LayoutEtichettaOfferte As Long = 90030000000094
    Public Const TPPosLabel_TXT_LayoutEtichettaProdotto As Long = 90030000000095
    Public Const TPPosLabel_TXT_DescrEtichettaLinea1 As Long = 90030000000096
    Public Const TPPosLabel_TXT_DescrEtichettaLinea2 As Long = 90030000000097
    Public Const TPPosLabel_TXT_OpzioniVend As Long = 90030000000098
    Public Const TPPosLabel_TXT_ImpostaPrezzo As Long = 90030000000099
    Public Const TPPosLabel_TXT_ImpostaQuantita As Long = 90030000000100
    Public Const TPPosLabel_TXT_ResoConsentito As Long = 90030000000101
    Public Const TPPosLabel_TXT_ScontiSubtotale As Long = 90030000000102
    Public Const TPPosLabel_TXT_Scontabile As Long = 90030000000103
    Public Const TPPosLabel_TXT_ObbligoCodAccessorio As Long = 90030000000104
    Public Const TPPosLabel_TXT_FinalizzaScontrino As Long = 90030000000105
    Public Const TPPosLabel_TXT_VerQtaResidua As Long = 90030000000106
    Public Const TPPosLabel_TXT_Generale As Long = 90030000000107
    Public Const TPPosLabel_TXT_Vendita As Long = 90030000000108
    Public Const TPPosLabel_TXT_CodiciVendita As Long = 90030000000109
    Public Const TPPosLabel_TXT_Acquisto As Long = 90030000000110
    Public Const TPPosLabel_TXT_Magazzino As Long = 90030000000111
    Public Const TPPosLabel_TXT_ECommerce As Long = 90030000000112
    Public Const TPPosLabel_TXT_DistintaBase As Long = 90030000000113
    Public Const TPPosLabel_TXT_TipoVendArt As Long = 90030000000114
    Public Const TPPosLabel_TXT_RepartoCassa As Long = 90030000000115
    Public Const TPPosLabel_TXT_Prezzi As Long = 90030000000116
    Public Const TPPosLabel_TXT_StoricoPrezziVend As Long = 90030000000117
    Public Const TPPosLabel_TXT_CodiciBilancia As Long = 90030000000118
    Public Const TPPosLabel_TXT_CodiciCassa As Long = 90030000000119
    Public Const TPPosLabel_TXT_AssociazioniForn As Long = 90030000000120
    ''' <summary>
    ''' Salva at 121 and Chiudi at 122 are label codes. The menu block has its own
    ''' TPPosMenu_TXT_Save and TPPosMenu_TXT_Chiudi with different values.
    ''' </summary>
    Public Const TPPosLabel_TXT_Salva As Long = 90030000000121
    Public Const TPPosLabel_TXT_Chiudi As Long = 90030000000122
    Public Const TPPosLabel_TXT_InfoApprovigionamento As Long = 90030000000123
    Public Const TPPosLabel_TXT_ContatoriMagazzino As Long = 90030000000124
    Public Const TPPosLabel_TXT_Attivo As Long = 90030000000125
    Public Const TPPosLabel_TXT_ECommQtaWarning As Long = 90030000000126
    Public Const TPPosLabel_TXT_ECommQtaEsclusione As Long = 90030000000127
    Public Const TPPosLabel_TXT_DescrEstesa As Long = 90030000000128
    Public Const TPPosLabel_TXT_StatoAssortimento As Long = 90030000000129
    Public Const TPPosLabel_TXT_GridInfoEtichettaProdTitle As Long = 90030000000130
    Public Const TPPosLabel_TXT_NumPezzi As Long = 90030000000131
    ''' <summary>
    ''' 132 is the last label value. The 9003 run from 011 to 132 has no gaps or repeats in this
    ''' class.
    ''' </summary>
    Public Const TPPosLabel_TXT_IngredientiAllergeniLotti As Long = 90030000000132

#End Region

#Region " MessageString "
    ''' <summary>
    ''' Message texts take the 9004 block, numbered 001 to 033.
    ''' </summary>
    Public Const MSG_SelGruppoArt As Long = 90040000000001
    Public Const MSG_SelCodCassaEdit As Long = 90040000000002

    ''' <summary>
    ''' 003 to 007 are the CodCassa delete codes in declaration order: SelCodCassaDel,
    ''' CodCassaDelConfirm, CodCassaDelAlreadySet, CodCassaDel and CodCassaDel2.
    ''' </summary>
    Public Const MSG_SelCodCassaDel As Long = 90040000000003
    Public Const MSG_CodCassaDelConfirm As Long = 90040000000004
    Public Const MSG_CodCassaDelAlreadySet As Long = 90040000000005
    Public Const MSG_CodCassaDel As Long = 90040000000006
    Public Const MSG_CodCassaDel2 As Long = 90040000000007

    Public Const MSG_SelCodBilanciaEdit As Long = 90040000000008

    ''' <summary>
    ''' The CodBilancia delete codes, 009 to 013, repeat the CodCassa pattern six values higher. For
    ''' example, SelCodCassaDel is 003 and SelCodBilanciaDel is 009.
    ''' </summary>
    Public Const MSG_SelCodBilanciaDel As Long = 90040000000009
    Public Const MSG_CodBilanciaDelConfirm As Long = 90040000000010
    Public Const MSG_CodBilanciaDelAlreadySet As Long = 90040000000011
    Public Const MSG_CodBilanciaDel As Long = 90040000000012
    Public Const MSG_CodBilanciaDel2 As Long = 90040000000013

    Public Const MSG_SelArtFornEdit As Long = 90040000000014

    ''' <summary>
    ''' The ArtForn delete group has no AlreadySet or second delete code, so it takes only 015 to
    ''' 017. ScortaMinErrata at 018 follows in the same group.
    ''' </summary>
    Public Const MSG_SelArtFornDel As Long = 90040000000015
    Public Const MSG_ArtFornDelConfirm As Long = 90040000000016
    Public Const MSG_ArtFornDel As Long = 90040000000017
    Public Const MSG_ScortaMinErrata As Long = 90040000000018

    Public Const MSG_SelDiBaEdit As Long = 90040000000019

    ''' <summary>
    ''' The DiBa delete codes, 020 to 022, have the same three-step shape as ArtForn: SelDiBaDel,
    ''' DiBaDelConfirm and DiBaDel.
    ''' </summary>
    Public Const MSG_SelDiBaDel As Long = 90040000000020
    Public Const MSG_DiBaDelConfirm As Long = 90040000000021
    Public Const MSG_DiBaDel As Long = 90040000000022
    Public Const MSG_SelECommImg As Long = 90040000000023
    Public Const MSG_SelECommImgDel As Long = 90040000000024
    ''' <summary>
    ''' 023 to 033 sit in one group without blank lines between them, each a single code with its
    ''' own row.
    ''' </summary>
    Public Const MSG_ArtModificheNonSalvate As Long = 90040000000025
    Public Const MSG_CodArtRequired As Long = 90040000000026
    Public Const MSG_CodArtNonUnivoco As Long = 90040000000027
    Public Const MSG_DescrArtObbligatoria As Long = 90040000000028
    Public Const MSG_UMConfRequired As Long = 90040000000029
    Public Const MSG_ArtIVARequired As Long = 90040000000030
    Public Const MSG_ArtRepCassaRequired As Long = 90040000000031
    Public Const MSG_ArtNonTrattato As Long = 90040000000032
    ''' <summary>
    ''' 033 is the last 9004 value. A message placed after it would take 90040000000034 to keep the
    ''' block free of gaps.
    ''' </summary>
    Public Const MSG_DatiSalvati As Long = 90040000000033

#End Region

    ''' <summary>
    ''' This instance owns the connection. It is opened in New, used by ItemList and closed in
    ''' Dispose.
    ''' </summary>
    Private _DBConn As SqlConnection = Nothing
    ''' <summary>
    ''' Maps each Codice to its Testo. It is filled once in New and set to Nothing by Dispose.
    ''' </summary>
    Private _dtLocStrings As Hashtable = Nothing
    ''' <summary>
    ''' Base table name. New may append "_EN" before the texts are loaded, and it does not change
    ''' afterwards.
    ''' </summary>
    Private _strTableName As String = "LocStrings"

    '#####################################################################################################################################################################################
    Public ReadOnly Property TableName() As String
        Get
            ' Returns "LocStrings" or "LocStrings_EN", whichever the constructor chose.
            Return _strTableName
        End Get
    End Property

    '#####################################################################################################################################################################################
    Public Function ItemList(Optional ByVal Filter As String = Nothing, Optional ByVal Sort As String = Nothing) As Hashtable
        ' strSQL is built fresh on each call, so the Filter or Sort from one call never carries
        ' over to the next.
        Dim strSQL As String
        ' objDB is a local helper created for each call. The connection handed to it is always
        ' this instance's _DBConn.
        Dim objDB As TPCommonDB.MSSQLServer

        ' The table name comes from _strTableName as set by the constructor, e.g. "SELECT * FROM
        ' LocStrings_EN" when English was chosen.
        strSQL = String.Format("SELECT * FROM {0}", _strTableName)
        ' Filter and Sort go into the statement as raw SQL text, so they must be valid clause
        ' fragments written without the WHERE and ORDER BY keywords. Nothing, empty or whitespace
        ' adds no clause. For example, Filter "Codice > 5" and Sort "Codice" give "SELECT * FROM
        ' LocStrings WHERE Codice > 5 ORDER BY Codice".
        If Not String.IsNullOrWhiteSpace(Filter) Then strSQL &= String.Concat(" WHERE ", Filter)
        ' WHERE is appended before ORDER BY, the order SQL requires. With only Sort "Testo", the
        ' statement is "SELECT * FROM LocStrings ORDER BY Testo".
        If Not String.IsNullOrWhiteSpace(Sort) Then strSQL &= String.Concat(" ORDER BY ", Sort)

        ' ItemList can be called again after construction, for example with a Filter. It returns a
        ' new map, and the map GetText reads stays the one New loaded.
        objDB = New TPCommonDB.MSSQLServer
        ' The Codice column gives the keys and the Testo column gives the values. The query runs
        ' on the connection owned by this instance.
        ItemList = objDB.GetHashTable(strSQL, TableField_Codice, TableField_Testo, _DBConn)
        ' Clearing objDB drops only the local reference to the helper. _DBConn stays open for
        ' later ItemList calls and for Dispose.
        objDB = Nothing
    End Function

    '#####################################################################################################################################################################################
    Public Function GetText(ByVal Codice As Long) As String
        ' Starting from an empty string means a missing code returns "" rather than Nothing.
        Dim strRit As String = String.Empty

        ' Any exception raised by the lookup, not only one for a missing code, lands in this
        ' Catch. GetText then returns an empty string instead of throwing.
        Try
            ' A code that is not in the map makes Item return Nothing, and the ToString call then
            ' throws a NullReferenceException, which the Catch below absorbs. The same happens
            ' after Dispose, because the map is then Nothing. Hashtable matches keys with Equals,
            ' so the lookup hits only when the stored key is a boxed Long. A boxed Integer or
            ' Decimal with the same number does not equal it. If the stored value is DBNull,
            ' ToString yields an empty string and nothing is logged.
            strRit = _dtLocStrings.Item(Codice).ToString
        Catch ex As Exception
            ' The first call passes ex.Message with LoggerType.DB, and the second passes the
            ' exception object with LoggerType.LOG. Both use LogType.ONSCREEN at WARNING level, so
            ' each failed lookup makes two WriteLog calls.
            TPCommon.Log.WriteLog(TPCommon.Log.LogType.ONSCREEN, TPCommon.Log.LevelType.WARNING, TPCommon.Log.LoggerType.DB, ex.Message, Nothing, Nothing)
            TPCommon.Log.WriteLog(TPCommon.Log.LogType.ONSCREEN, TPCommon.Log.LevelType.WARNING, TPCommon.Log.LoggerType.LOG, Nothing, ex, Nothing)
        End Try
        ' This keeps Replace and Trim from ever running on Nothing, so GetText always returns a
        ' String.
        If String.IsNullOrEmpty(strRit) Then strRit = String.Empty
        ' The table marks line breaks with the literal token <CRLF>. Trim then strips whitespace
        ' at both ends, including a line break the token produced there. For example,
        ' "Riga1<CRLF>Riga2" becomes two lines, and "Testo<CRLF>" becomes "Testo".
        Return strRit.Replace("<CRLF>", vbCrLf).Trim
    End Function

    '#####################################################################################################################################################################################
    Public Sub New(ByVal DBParams As TPCommonDB.MSSQLServer.DBParameters, ByVal CodLocalissazione As Configurazioni.CodLocalizzazione)
        ' objDB is a short-lived helper. Only the connection that OpenDBConn returns is kept, in
        ' _DBConn.
        Dim objDB As TPCommonDB.MSSQLServer

        ' Only Inglese changes the table. Every other localization code keeps the base table name.
        ' The suffix is added once per instance, so the name is "LocStrings" or "LocStrings_EN".
        Select Case CodLocalissazione
            Case Configurazioni.CodLocalizzazione.Inglese : _strTableName &= "_EN"
        End Select

        ' 400 and 120 are handed to OpenDBConn as given. If OpenDBConn throws, _DBConn stays
        ' Nothing and the Try below is never reached, so nothing is disposed on that path.
        objDB = New TPCommonDB.MSSQLServer
        ' The connection is opened once and stays open for the life of the instance. Every
        ' ItemList call runs on it, and Dispose closes it.
        _DBConn = objDB.OpenDBConn(DBParams, 400, 120)
        objDB = Nothing

        ' ItemList reads _strTableName, so this load has to come after the Select Case above. All
        ' texts are read once, here. Rows changed in the database later are not seen until a new
        ' instance is built. A failure to open the connection or to read the table leaves the
        ' constructor with that exception, and a failed read disposes the connection first.
        Try
            ' Passing Nothing for both arguments adds no WHERE or ORDER BY, so every row of the
            ' chosen table goes into the map. For Inglese the statement is "SELECT * FROM
            ' LocStrings_EN".
            _dtLocStrings = ItemList(Nothing, Nothing)
        Catch
            ' A constructor that throws hands back no instance on which the caller could call
            ' Dispose. The open connection is therefore released here.
            _DBConn.Dispose()
            ' A bare Throw rethrows the same exception with its original stack trace, so the
            ' caller sees the read failure itself.
            Throw
        End Try
    End Sub

#Region " IDisposable Support "
    ''' <summary>
    ''' True once Dispose has run, whatever the value of disposing was.
    ''' </summary>
    Private disposedValue As Boolean ' Per rilevare chiamate ridondanti

    ' IDisposable

    '#####################################################################################################################################################################################
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' The guard makes repeated Dispose calls do nothing.
        If Not Me.disposedValue Then
            ' With disposing False, nothing is released here. The connection and the map are
            ' touched only on the path from Dispose(), which passes True.
            If disposing Then
                ' The connection is closed when it is still open, and disposed and cleared in any state.
                If Me._DBConn.State = ConnectionState.Open Then
                    Me._DBConn.Close()
                End If
                Me._DBConn.Dispose()
                ' With the field set to Nothing, an ItemList call after Dispose passes Nothing as
                ' the connection to GetHashTable.
                Me._DBConn = Nothing

                ' After this GetText returns "" for every code and logs a warning each time.
                If Not Me._dtLocStrings Is Nothing Then Me._dtLocStrings = Nothing
            End If
        End If
        ' The flag is set outside the disposing branch, so a call with disposing False also marks
        ' the instance as done. A later Dispose(True) then skips closing the connection.
        Me.disposedValue = True
    End Sub

    ' Questo codice è aggiunto da Visual Basic per implementare in modo corretto il modello Disposable.
    '#####################################################################################################################################################################################
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Non modificare questo codice. Inserire il codice di pulitura in Dispose(ByVal disposing As Boolean).
        Dispose(True)
        ' Tells the garbage collector that no finalizer needs to run for this instance, since
        ' Dispose has already released the connection.
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class
