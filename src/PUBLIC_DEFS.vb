' Holds the program's global state as module-level fields: series flags, model and price tables,
' coil geometry, per-speed results, per-unit inputs and text and language indexes. Because
' everything is Public shared state, the order in which callers fill these fields decides what
' later reads see. FCDatTab, OneSizeData, OneSpeedData and Execution keep their inner arrays
' Nothing until their Initialize method runs ReDim, so Initialize must be called on each element
' before any inner array is indexed. ERROR_MESSAGE and er wrap private strings so that changes can
' be logged through Utils.AddTo_LOG_MESSAGES when ISDLL and DO_LOG_MESSAGES_OUTPUT are both set.
Option Strict Off
Option Explicit On 

Module PUBLIC_DEFS
    ''' <summary>
    ''' In VB.NET a comma list followed by one As clause gives every name that type, so all four
    ''' flags here are Boolean. Most flag names match srs members, but IS_SKECM and IS_SK_ECM are
    ''' two separate fields, so setting one leaves the other unchanged.
    ''' </summary>
    Public IS_CRC, IS_CRT, IS_CRR, IS_CRSO As Boolean
    Public IS_SK, IS_CCN As Boolean
    Public IS_CVP As Boolean
    Public IS_CVP_ECM As Boolean
    Public IS_CRTECM, IS_SLIM_ECM As Boolean
    Public IS_CRC_ECM, IS_CCN_ECM As Boolean
    Public IS_MTO As Boolean
    Public IS_SKECM As Boolean
    Public IS_SK_ECM As Boolean
    Public IS_SK_ECM_IR As Boolean

    ''' <summary>
    ''' Each CVP option has two Shorts, an index and a code, kept as separate fields; both start at
    ''' 0 until assigned.
    ''' </summary>
    Public CVP_indexof_ElectricHeater As Short
    Public CVP_indexof_RemoteControl As Short
    Public CVP_indexof_MBelectronicBoard As Short
    Public CVP_indexof_TwoWayValve As Short
    Public CVP_indexof_ThreeWayValve As Short

    Public CVP_codeof_ElectricHeater As Short
    Public CVP_codeof_RemoteControl As Short
    Public CVP_codeof_MBelectronicBoard As Short
    Public CVP_codeof_TwoWayValve As Short
    Public CVP_codeof_ThreeWayValve As Short
Public Is_SERIES_UNDER_DEVELOPEMENT As Boolean
    ''' <summary>
    ''' srs starts at 1, so arrays with upper bound 14, such as FC, NumModel and PermittedFantypes,
    ''' can be indexed directly by a series value, with index 0 outside the enum's range.
    ''' </summary>
    Enum srs
        CRC = 1
        CRT = 2
        CRR = 3
        CRSO = 4
        SK = 5
        CCN = 6
        CVP = 7
        CRTECM = 8
        SLIM_ECM = 9
        CRC_ECM = 10
        CCN_ECM = 11
        MTO = 12
        SKECM = 13
        CVP_ECM = 14
    End Enum
    ''' <summary>
    ''' Equals the highest srs value. Adding a series means raising this constant, the srs enum and
    ''' the arrays bounded at 14 together.
    ''' </summary>
    Public Const NumOfSeries As Short = 14
    'Next version of sk is identified by this number
    Public SKVERSION_BASE, SKVERSION_ElecRes, SKVERSION_MB, SKVERSION_MB_ElecRes As Short

    Public SK_ECM_VERSION_BASE, SK_ECM_VERSION_MB As Short

    ''' <summary>
    ''' VB array bounds are upper bounds, so DescrOfVERSIONS(6) holds 7 strings (0 to 6), the same
    ''' count as ExecNam(6) and the NumEsec constant.
    ''' </summary>
    Public DescrOfVERSIONS(6) As String
    Public DescrOfVERSIONS_CVP(4) As String
    Public DescrOfVERSION_MT(3) As String
    Public SkDescrOfVERSIONS(4) As String
    Public Sk_ECM_DescrOfVERSIONS(2) As String
    Public DescrOfVERSION_CRS As String

    ''' <summary>
    ''' These four arrays share upper bound 10 (11 entries). Full_ModelNames pairs each of those 11
    ''' rows with a second index up to 6, the same bound as NumEsec.
    ''' </summary>
    Public ModelSizes(10) As Short
    Public ModelNames(10) As String
    Public ModelNamesPlus(10) As String
    Public Full_ModelNames(10, 6) As String
    Public ModelNums(10) As String
    Public NumModel(14) As Short

    Public Pass_Word As String = "PASSWORD_PLACEHOLDER"

    Public NumOfMobilInputSK, NumOfMobilInputSK_ECM As Short

    ''' <summary>
    ''' Each series has its own table shape (three or four dimensions, different bounds), so index
    ''' order cannot be shared between them; every cell is 0 until filled.
    ''' </summary>
    Public FattPressEst_CRS_OnMaxM3h(8, 5, 4) As Single
    Public FattPressEstM3OnMaxM3hMT(11, 3, 5, 6) As Single
    Public FattPressEst_CRC_OnMaxM3h(6, 6, 9) As Single
    Public FattPressEst_CRC_ECM_OnMaxM3h(10, 6, 9) As Single
    Public FattPressEst_CRT_OnMaxM3h(3, 6) As Single
    Public FattPressEst_CRT_ECM_OnMaxM3h(3, 3) As Single

    Public Break_On_All_Errors As Boolean
    Public DataBaseVersion, ShownProgramVersion As String
    Public DefaultRiscTE2T As Single
    Public DefaultRiscTE4T As Single
    Public DefaultRiscTU2T As Single
    Public DefaultRiscTU4T As Single
    Public FirstTime4T As Boolean
    Public FirstTime2T As Boolean
    Public ActualFramNum As Integer

    Public TOLERANCE_INDEX As Short

    ''' <summary>
    ''' Declared without bounds, these arrays are Nothing until a ReDim sizes them, and indexing
    ''' before that raises a NullReferenceException.
    ''' </summary>
    Public CRS_ECM_VOLT() As Single
    Public CRS_ECM_AirFlow() As Single
    Public CRS_ECM_Motor_W() As Single
    Public CRS_ECM_dBA() As Single
    Public CRS_ECM_MaxNumOfSpeeds As Short
    Public CRS_ECM_FullNumOfSpeeds As Short
    Public CRS_ECM_n3(,,) As Single
    Public CRS_ECM_n2(,,) As Single
    Public CRS_ECM_n(,,) As Single
    Public CRS_ECM_C(,,) As Single
    Public CRS_ECM_Pa(,,) As Single

    Public SelectedFanTypeName As String
    Public SelectedEsecuzName As String
    Public SelectedNumOfCoilsName As String
    Public GlycolNames() As String
    Public SelectedMotorTypeName As String
    Public SelectedFilterTypeName As String
    Public SelectedSpeedRangeName As String
    Public SelectedHeightName As String

    ''' <summary>
    ''' Each cell holds three Singles. CERTIF_VALS is allocated when the module loads: 2 × 12 × 2 ×
    ''' 10 × 6 × 12 = 34,560 structures, all zero.
    ''' </summary>
    Public Structure CERTIF_Data
        Public kPa As Single
        Public kWTot As Single
        Public kWSens As Single
    End Structure
    Public CERTIF_VALS(1, 11, 1, 9, 5, 11) As CERTIF_Data

    ''' <summary>
    ''' Values run without gaps from 0 to 11, so a VERSIONI value can index arrays with upper bound
    ''' 11.
    ''' </summary>
    Enum VERSIONI
        GARREREL = 0
        ROVER = 1
        JALRAREL = 2
        roca = 3
        NORRALIN = 4
        QUAVEVEL = 5
        FAIR = 6
        MELREMEX = 7
        SYTANIX = 8
        GARRINIX = 9
        MTA = 10
        WELNOTIA = 11
    End Enum


    ''' <summary>
    ''' The numbering continues across the blank lines, running from 0 to 45 without gaps, so a new
    ''' entry should take 46 to keep values unique.
    ''' </summary>
    Enum Texts_Fields
        SECTION = 0
        ENGLISH_ELLELIA = 1
        ITALIAN_ELLELIA = 2
        GERMAN_ELLELIA = 3
        FRENCH_ELLELIA = 4
        SPANISH_ELLELIA = 5
        PORTUG_ELLELIA = 6
        POLISH_ELLELIA = 7
        SERB_ELLELIA = 8
        CZECH_ELLELIA = 9
        ROCAENGL_DBF = 10
        ROCAFRNC_DBF = 11
        JALRAREL_ITAL = 12
        JALRAREL_ENGL = 13
        JALRAREL_RUSS = 14
        Jalrarel_French = 15
        Jalrarel_Spanish = 16
        Jalrarel_German = 17

        ROVER_DBF = 18
        ENGLISH_OEM = 19
        ITALIAN_OEM = 20
        SPANISH_OEM = 21
        GERMAN_OEM = 22
        FRENCH_OEM = 23
        FAIR_FRENCH = 24
        FAIR_ENGL = 25

        PORTUG_FAIR = 26
        FLK_ENGLISH = 27
        ENGLISH_TRN = 28
        ITALIAN_TRN = 29
        GERMAN_TRN = 30
        FRENCH_TRN = 31
        SPANISH_TRN = 32

        ENGLISH_SYTANIX = 33
        ITALIAN_SYTANIX = 34
        FRENCH_SYTANIX = 35
        SPANISH_SYTANIX = 36
        GERMAN_SYTANIX = 37
        DUTCH_SYTANIX = 38
        GARRINIX_ENGL = 39

        ENGLISH_MTA = 40
        ITALIAN_MTA = 41
        GERMAN_MTA = 42
        FRENCH_MTA = 43

        ENGLISH_WELNOTIA = 44
        GERMAN_WELNOTIA = 45

    End Enum

    ''' <summary>
    ''' The scalar fields default to 0, but every array field is Nothing until Initialize runs.
    ''' </summary>
    Public Structure OneSpeedData
        Public AirFlow() As Single
        Public AirFlowReal() As Single
        Public AirFlowRealHeating() As Single
        Public MotorW As Single
        Public NoiseRating As Single
        Public NoiseCriteria As Single
        Public ThrowDistanceHeating As Single
        Public ThrowDistanceCooling As Single
        Public dBa() As Single
        Public FiltEff As Single
        'coil data
        Public TotalP() As Single
        Public SensP() As Single
        Public RiscP() As Single

        ''' <summary>
        ''' ReDim without Preserve replaces each array with a fresh 7-element array (0 to 6), so
        ''' calling this again discards values already stored.
        ''' </summary>
        Public Sub Initialize()
            ReDim Me.AirFlow(6)
            ReDim Me.AirFlowReal(6)
            ReDim Me.AirFlowRealHeating(6)
            ReDim Me.dBa(6)
            ReDim Me.TotalP(6)
            ReDim Me.SensP(6)
            ReDim Me.RiscP(6)
        End Sub
    End Structure


    ''' <summary>
    ''' VBFixedArray only tells the VB file I/O functions how many elements to read or write; it
    ''' allocates nothing, which is why Initialize has to ReDim each array.
    ''' </summary>
    Public Structure OneSizeData
        Public ModelIndex As Short
        'data about movement
        <VBFixedArray(6)> Public Nam() As String
        <VBFixedArray(6)> Public LungOfMob() As Short
        <VBFixedArray(6)> Public ProfOfMob() As Short
        'VitalData of given type with given size
        <VBFixedArray(6)> Public SP() As OneSpeedData
        Public MinQw As Single
        Public MaxQw As Single
        <VBFixedArray(3)> Public FattPressEstKw() As Single
        <VBFixedArray(3)> Public FattPressEstM3() As Single

        Public Sub Initialize()
            ReDim Me.Nam(6)
            ReDim Me.LungOfMob(6)
            ReDim Me.ProfOfMob(6)
            ' This makes 7 OneSpeedData values whose own arrays are still Nothing, so each
            ' SP(k).Initialize must also be called before SP(k).AirFlow or the other arrays are
            ' used.
            ReDim Me.SP(6)
            ReDim Me.FattPressEstKw(3)
            ReDim Me.FattPressEstM3(3)
        End Sub
    End Structure


    ''' <summary>
    ''' Initialization is three levels deep: FC(s).Initialize, then FC(s).SZ(z).Initialize for each
    ''' of the 13 sizes (0 to 12), then SZ(z).SP(k).Initialize for each speed.
    ''' </summary>
    Public Structure FCDatTab
        Public Model As String
        Public SZ() As OneSizeData
        Public AltOfMob() As Short
        Public ExtPress() As Single

        Public Sub Initialize()
            ReDim Me.SZ(12)
            ReDim Me.AltOfMob(6)
            ReDim Me.ExtPress(25)
        End Sub
    End Structure
    ''' <summary>
    ''' Risc and Raff use 1 and 2 here, the same values as in eFun.
    ''' </summary>
    Public Enum QualiFun
        Risc = 1
        Raff = 2
        ''' <summary>
        ''' These two combined values have no counterpart in eFun, which only defines 1 and 2.
        ''' </summary>
        RaffRisc = 3
        RiscRaff = 4
    End Enum
    ''' <summary>
    ''' FC is an array of structures, so FC(s).Initialize() changes the element in place, while
    ''' calling Initialize on a local copy leaves the array element untouched. Such a copy still
    ''' shares the inner arrays with the element it came from.
    ''' </summary>
    Public FC(14) As FCDatTab

    ''' <summary>
    ''' Initialize allocates Price with 7 × 10 × 15 × 7 = 7,350 Doubles and CodiceMagaz with 7 × 10
    ''' × 15 = 1,050 strings for each Execution.
    ''' </summary>
    Public Structure Execution
        Public Code As String
        Public Code2 As String
        Public STDCode As String
        Public SKCode As String
        Public SKCode0 As String
        Public SKCode0JALRAREL As String
        Public SKCode0VTERRA As String
        Public SKCode0FAIR As String
        Public SK_ECMCode As String
        Public SK_ECMCode0 As String
        Public SK_ECMCode0JALRAREL As String
        Public SK_ECMCode0VTERRA As String
        Public SK_ECMCode0FAIR As String
        Public VideoNam As String
        Public Nam As String
        Public Price(,,,) As Double
        Public CodiceMagaz(,,) As String

        Public Sub Initialize()
            ReDim Me.Price(6, 9, 14, 6)
            ReDim Me.CodiceMagaz(6, 9, 14)
        End Sub
    End Structure

    ''' <summary>
    ''' Nine Execution values (0 to 8), each with Nothing arrays until its own Initialize call.
    ''' </summary>
    Public Exec(8) As Execution

    Public ExecNam(6) As String
    Public ExecNamSK(4) As String
    Public ExecNamSK_ECM(2) As String

    Public PermittedFantypes(14) As Boolean

#Region "PriceData"
    ''' <summary>
    ''' 5 rows by 22 columns. Prices and codes use the same shape, so the same index pair addresses
    ''' a matching price and code.
    ''' </summary>
    Public CVP_Price(4, 21) As Double
    Public CVP_CodiceMagaz(4, 21) As String
    ''' <summary>
    ''' Values 0 to 6 match the first seven PriceFactorCodes; PriceFactorCodes adds JalrarelRussian
    ''' as 7.
    ''' </summary>
    Public Enum PriceIndex
        PREZZO_ELLELIA = 0
        PREZZO_FAIR = 1
        PREZZO_roca = 2
        PREZZO_Jalrarel = 3
        PREZZO_JalrarelEng_ANNULLATO = 4
        PREZZO_ElleliaFrench_ANNULLATO = 5
        PREZZO_NORRALINSpanish = 6
    End Enum
    ''' <summary>
    ''' PriceFactorVals and CurrencyNames both have upper bound 7, one slot per PriceFactorCodes
    ''' value, so a code can index them directly.
    ''' </summary>
    Public Enum PriceFactorCodes
        ELLELIA = 0
        FAIR = 1
        roca = 2
        JalrarelItal = 3
        JalrarelEng = 4
        ElleliaFrench = 5
        NORRALINSpanish = 6
        JalrarelRussian = 7
    End Enum
    Public PriceFactorVals(7) As Single
    Public CurrencyNames(7) As String

#End Region

    ''' <summary>
    ''' The numbers partly match Coil_Class: StandardPower = Standard = 1 and HighPower = 2 in both
    ''' enums, while the Additional values 3 and 4 and NotPresent 0 have no Coil_Class member.
    ''' </summary>
    Enum XLS_CoilClass As Short
        NotPresent = 0
        StandardPower = 1
        HighPower = 2
        AdditionalStandardPower = 3
        AdditionalHighPower = 4
    End Enum

    ''' <summary>
    ''' Has only the values 1 and 2, so a Short holding 0 or any value above 2 does not correspond
    ''' to any member.
    ''' </summary>
    Enum Coil_Class As Short 'not more than 2 coil class for each unit
        Standard = 1
        HighPower = 2
    End Enum

    Public ThisSizeNumberOfModels As Short
    Public ThisSizeModels(6) As String
    Public ThisSizeCoilTypes(6) As Short
    ''' <summary>
    ''' The first bound matches the srs range (14) and the second matches the ThisSize arrays (6).
    ''' </summary>
    Public CoilClassInXLS(14, 6) As Short

    ''' <summary>
    ''' Upper bound 12 matches FCDatTab.SZ, giving 13 entries.
    ''' </summary>
    Public EachSizeAllModelsName(12) As String


    Enum eFun
        CAL = 1
        FRE = 2
    End Enum

    Public ThisSizeMainCoilClasses(6) As Short
    Public ThisSizeAdditionalCoilClasses(6) As Short
    Public MainCoilClass, AdditionalCoilClass As Short

#Region "used for CalcGrid DataAdapter"
    ''' <summary>
    ''' DESCRIZIONE takes position 0, so every price field here is one above its PriceIndex value:
    ''' PREZZO_FAIR is 1 in PriceIndex and 2 here.
    ''' </summary>
    Public Enum PricesFields
        DESCRIZIONE = 0
        PREZZO_ELLELIA = 1
        PREZZO_FAIR = 2
        PREZZO_roca = 3
        PREZZO_Jalrarel = 4
        PREZZO_JalrarelEng_ANNULLATO = 5
        PREZZO_ElleliaFrench_ANNULLATO = 6
        PREZZO_NORRALINSpanish = 7
        CODICE_ELLELIA = 8
        CODICE_FAIR = 9
        DESCRIZIONE_FAIR = 10
        DESCRIZIONE_QUAVEVEL = 11
    End Enum
    ''' <summary>
    ''' Values run without gaps from 0 to 61; adding a field in the middle would shift every later
    ''' number.
    ''' </summary>
    Public Enum AcsrFields
        INTERNAL_CODE = 0
        SERIE = 1
        SIGLA = 2
        SIGLA_OBREVEL = 3
        PARTE = 4
        VERS = 5
        Sizes2T_FST = 6
        Sizes2T_FSR = 7
        Sizes2T_FSL = 8
        Sizes2T_CRC = 9
        Sizes4T_FST = 10
        Sizes4T_FSL = 11
        Sizes4T_CRC = 12
        SIZE1 = 13
        SIZE2 = 14
        SIZE1FSR = 15
        SIZE2FSR = 16
        SIZE1FSL = 17
        SIZE2FSL = 18
        SIZE1SK = 19
        SIZE2SK = 20
        SIZE1MT = 21
        SIZE2MT = 22
        APPLAYTO = 23
        Prezzo = 24
        prezzo2 = 25
        prezzo3 = 26
        PriceJalrarel = 27
        PriceNORRALINSpanish = 28
        SIGLA_OEM = 29
        SIGLA_JALRAREL = 30
        IsForMelremex = 31
        SIGLATRANE = 32
        ORDINAMENT = 33
        ENGLISH = 34
        Italian = 35
        GERMAN = 36
        FRENCH = 37
        SPANISH = 38
        PORTOGHESE = 39
        POLACCO = 40
        ENGLISH_ROCA = 41
        FRENCH_ROCA = 42
        Rover_English = 43
        ENGLISH_OEM = 44
        Italian_OEM = 45
        Spanish_OEM = 46
        GERMAN_OEM = 47
        FRENCH_OEM = 48
        FAIR_FRENCH = 49
        FAIR_ENGLISH = 50
        MELREMEX_ENGLISH = 51
        SERBIAN = 52
        CZECH = 53
        JALRAREL_RUSSO = 54
        Jalrarel_Italian = 55
        Jalrarel_English = 56
        Jalrarel_French = 57
        Jalrarel_Spanish = 58
        Jalrarel_German = 59
        FLK_ENGLISH = 60
        GARRINIX_ENGL = 61
    End Enum

    ''' <summary>
    ''' Shares member names with AcsrFields but not their numbers: VERS is 5 in AcsrFields and 10
    ''' here, and SIZE1 is 13 there and 18 here, so values from one enum must not index data laid
    ''' out by the other.
    ''' </summary>
    Public Enum AcsrGARRINIX
        INTERNAL_CODE = 0
        SERIE = 1
        SIGLA = 2
        PARTE = 3
        ENGLISH = 4
        ENGLISH_SHORT = 5
        SIGLA_ELLELIA = 6
        SIGLA_ELLELIA2 = 7
        INTERNAL_CODE_ELLELIA = 8
        PARTE_ELLELIA = 9
        VERS = 10
        Sizes2T_FST = 11
        Sizes2T_FSR = 12
        Sizes2T_FSL = 13
        Sizes2T_CRC = 14
        Sizes4T_FST = 15
        Sizes4T_FSL = 16
        Sizes4T_CRC = 17
        SIZE1 = 18
        SIZE2 = 19
        SIZE1FSR = 20
        SIZE2FSR = 21
        SIZE1FSL = 22
        SIZE2FSL = 23
        SIZE1SK = 24
        SIZE2SK = 25
        SIZE1MT = 26
        SIZE2MT = 27
    End Enum

    ''' <summary>
    ''' No explicit values, so members count from English = 0 up to Portugese = 8.
    ''' </summary>
    Public Enum XCEL_FORMULA_LANG As Integer
        English
        Dutch
        German
        French
        Spanish
        Finnish
        Italian
        Swedish
        Portugese
    End Enum

    ''' <summary>
    ''' The three string arrays are Nothing until a ReDim sizes them.
    ''' </summary>
    Public XCEL_LANGS() As String
    Public XCEL_LocalRound() As String
    Public XCEL_LocalSum() As String
    Public XCEL_LANG_NUM As Short

    Public TYPE2_EXCEL_EXPORT As Boolean

#End Region

    Public Structure SySinfData
        Public WorkAreaLeft As Single
        Public WorkAreaWidth As Single
        Public WorkAreaTop As Single
        Public WorkAreaHeight As Single
    End Structure
    Public Structure InpDatOffer
        Public NumOfPositions As Short
        Public StampoPrezGross As Short
        Public StampoPrezNet As Short
        Public PrintDatiTec As Short
        Public StampoCondiz As Short
        Public Dat As String
        Public Customer As String
        Public Agente As String
        Public Job As String
        Public NumOff As String
        Public ScontoInp As String 'input data for sconto
        Public StampoDescr As Short
        Public StampoIntestaz As Short
        Public ProgramName As String
        Public ProgramVersion As String
        Public StampoDISE As Short
    End Structure
    ''' <summary>
    ''' All fields except RowPos and INTERNAL_CODE are strings, which stay Nothing until assigned.
    ''' </summary>
    Public Structure AccessorLine
        Public RowPos As Short
        Public INTERNAL_CODE As Short
        Public GARREREL As String
        Public sytanix As String
        Public roca As String
        Public DESCR As String
        Public SERIE As String
        Public SIGLA As String
        Public PARTE As String
        Public VERS As String
        Public Sizes2T_CRT As String
        Public Sizes2T_CRR As String
        Public Sizes2T_SLIM As String
        Public Sizes2T_CRC As String
        Public Sizes4T_CRT As String
        Public Sizes4T_SLIM As String
        Public Sizes4T_CRC As String
        Public SIZE1 As String
        Public SIZE2 As String
        Public SIZE1CRR As String
        Public SIZE2CRR As String
        Public SIZE1FSL As String
        Public SIZE2FSL As String
        Public SIZE1SK As String
        Public SIZE2SK As String
        Public SIZE1MT As String
        Public SIZE2MT As String
        Public APPLAYTO As String
        Public Prezzo As String
        Public prezzo2 As String
        Public prezzo3 As String
        Public PriceJalrarel As String
        Public PriceNORRALINSpanish As String

        Public SIGLA_JALRAREL As String
        Public IsForMelremex As String
        Public SIGLA_QUAVEVEL As String
        Public ORDINAM As String

    End Structure
    ''' <summary>
    ''' AccLin is a single record apart from AccLins. Assigning it into AccLins(i) copies the
    ''' structure, so later edits to AccLin do not alter the stored row. AccLins itself is Nothing
    ''' until a ReDim sizes it.
    ''' </summary>
    Public AccLin As AccessorLine
    Public AccessorNotes() As String
    Public NumAccNotes As Short
    Public Const MaxNumAcc As Short = 600
    Public AccLins() As AccessorLine
    Public NumAcc As Short
    Public AcsryNumOfRec As Short
    Public AcsryRecNum As Short
    Public PermittedLingua As Boolean
    Public PermittedSfondo As Boolean
    Public PermittedFiltro As Boolean
    Public PROG_USER As String
    Public User_Internal As Boolean
    Public Const FileAcsry As Short = 177
    Public Const ArchivRecordLength As Integer = 4000
    Public Parm As ProgParm
    Public InOff As InpDatOffer
    Public MainFontName As String
    Public MainFontSize As Short
    Public MainFontBold As Short
    Public MainFontItalic As Short
    ''' <summary>
    ''' batter has 15 × 13 × 7 = 1,365 CoilData values; its bounds match FC(14), FCDatTab.SZ(12) and
    ''' the 6 used by the per-size arrays.
    ''' </summary>
    Public Structure CoilData
        Public Tubes As Short
        Public Rows As Single
        Public Circuits As Short
        Public FinLen As Short
        Public TubiSaltati As Short
        Public PassoAlette, PassoAlette2 As Single
        Public CoeffFreddo As Single
        Public CoeffCaldo As Single
        Public LungEquivFreddo As Single
        Public LungEquivCaldo As Single
        Public Geometria As Short
    End Structure
    Public batter(14, 12, 6) As CoilData 'batteries data
    Public IsNewPosRequested As Boolean

    Public GCP As Single
    Public Melremex_CCN_With_G3_Filter As Boolean
    Public Melremex_CCN_With_Special_Speed As Boolean
    Public Melremex_CCN_With_Special_Height As Boolean
    ''' <summary>
    ''' Equals the upper bound of ExecNam and DescrOfVERSIONS (6).
    ''' </summary>
    Public Const NumEsec As Short = 6
    Public SE As Single
    Public Valuta As String
    ''' <summary>
    ''' The structure's one Short field Perc is separate storage from the module-level Single array
    ''' also named Perc.
    ''' </summary>
    Structure PotCorrect
        Public Perc As Short
    End Structure
    Public CorrPot As PotCorrect
    Public Perc() As Single
    ''' <summary>
    ''' Risc, Raff and IAQ are structure fields made only of Singles, so each inp element carries
    ''' them already allocated and zeroed, with no Initialize needed. The mdIdx and CoilType fields
    ''' here are separate from the module-level variables of the same names.
    ''' </summary>
    Public Structure InpDatEachUnit
        Public NumUnit As Short
        Public Esecuz As Short
        Public FanType As Short
        Public QualiFun As Short
        Public NumOfCoils As Short
        Public IsSensPower As Short
        Public MotorType As Short
        Public ResaMax As Short
        Public ResaMaxModel As Short
        Public speed As Short
        Public PowerDat As Short
        Public WaterDat As Short
        Public AirDat As Short
        Public AccSelected As String
        Public Posiz As String
        Public SelectedUnit As Short
        Public Scelto As Short

        Public UR1 As Single
        Public TH As Single
        Public IAQ As IAQdata
        Public free1 As String
        Public Risc As DatiFunz
        Public Raff As DatiFunz
        Public ProgramName As String
        Public ProgramVersion As String
        Public CoilType As Short

        Public mdIdx As Short
        Public GlycolConcIdx As Short
        Public ExtPressIdx As Short

        Public GrigliaSK As Short 'grill code for sk

        Public SelectSpeedValue As Short 'speed selected in resa minima
        Public m3h As Single
        Public CoilOption As Short
        Public dBA As Single
        Public dBa_Dat As Short
        Public Filter As Short
        Public Height As Short
        Public SpeedRange As Short
        Public Plenum As Short
    End Structure
    ''' <summary>
    ''' 100 unit records (0 to 99).
    ''' </summary>
    Public inp(99) As InpDatEachUnit
    Public Structure IAQdata
        Public a As Single
        Public b As Single
        Public Cx As Single
        Public Css As Single
        Public CssReq As Single
        Public Ev As Single
        Public f As Single
        Public n As Single
        Public NGo As Single
        Public P As Single
        Public Q As Single
        Public Qi As Single
        Public Qv As Single
        Public QvDivQ As Single
        Public SigH As Single
        Public SmokP As Single
        Public FR As Single
        Public TipAmb As Single
    End Structure
    ''' <summary>
    ''' All twelve values are Singles starting at 0. Risc and Raff in InpDatEachUnit each hold their
    ''' own copy.
    ''' </summary>
    Public Structure DatiFunz
        Public PRI As Single
        Public PR As Single
        Public PSI As Single
        Public PS As Single
        Public TS As Single
        Public TE As Single
        Public ITU As Single
        Public IQWI As Single
        Public IQW As Single
        Public IDPWI As Single
        Public IDPW As Single
        Public Safety As Single

    End Structure
    Public CoilTypeTab1(400) As Short
    Public StartOfNextTextGrup As Short
    Public TextsActualPos As Short
    ''' <summary>
    ''' Both text field arrays have upper bound 20, the same as LangNamesShown and LangNamesCode.
    ''' </summary>
    Public Texts_Field(20) As Short
    Public Texts_Field_ALT(20) As Short
    Public Actual_Texts_Field As Short
    Public ALT_Texts_Field As Short
    Public ACC_DESCR_Field_ALT As Short

    Public NumOfLangNames As Short
    Public LangNamesShown(20) As String
    Public LangNamesCode(20) As String
    Public At_prog_start As Boolean
    Public NumOfShownForms2 As Short

    Public DatAzzer As Short
    Public NETUSER, FontScreenNam, StampaNam, AdvsPFontNam As String

    ''' <summary>
    ''' Parm is declared with this type earlier in the module; VB resolves type names across the
    ''' whole module, so declaration order does not matter.
    ''' </summary>
    Public Structure ProgParm
        Public FontName As String
        Public FontSize As Short
        Public FontBold As Short
        Public FontItalic As Short
        Public FontStrikeThru As Short
        Public FontUnderLine As Short
        Public ScreenFontName As String
        Public ScreenFontSize As Short
        Public ScreenFontBold As Short
        Public ScreenFontItalic As Short
        Public ScreenFontStrikeThru As Short
        Public ScreenFontUnderLine As Short
        Public PressedKey As Short
        Public Fase As Short
        Public PrecPag As Short
        Public NumOfFrames As Short
        Public GoBackSteps As Boolean
    End Structure
    ''' <summary>
    ''' All values are zero or negative: scelta 0, verif -1, panoram -2, verif_Strict -3.
    ''' </summary>
    Public Enum ResaMaxCode
        panoram = -2
        scelta = 0
        verif = -1
        verif_Strict = -3
    End Enum

    ''' <summary>
    ''' 201 × 21 = 4,221 SavDatEachSpeed values are allocated at module load; the numeric fields
    ''' start at 0 and the three strings start as Nothing.
    ''' </summary>
    Public SpeedVals(200, 20) As SavDatEachSpeed
    Public Structure SavDatEachSpeed
        Public RiscSpeed As Short
        Public RiscRows As Single
        Public Riscqw As Single
        Public RiscTU As Single
        Public Riscdpw As Single
        Public RiscPower As Single
        Public RiscPSE As Single
        Public RaffSpeed As Short
        Public RaffRows As Single
        Public Raffqw As Single
        Public RaffTU As Single
        Public Raffdpw As Single
        Public RaffPower As Single
        Public RaffPSE As Single
        Public RiscLAT As Single
        Public RaffLAT As Single
        Public MotorW As Single
        Public md As Single
        Public VOLT As Single
        Public ActualModelName As String
        Public SPEED_NAME As String
        Public PREZ As Single
        Public AirFlowM3h As Single
        Public CodiceMagaz As String

        Public RaffDBAp As Single
        Public RaffDBAW As Single
        Public RaffNoiseR As Single
        Public RaffNoiseCriteria As Single
        Public RaffThrowDistance As Single
        Public RiscDBAp As Single
        Public RiscDBAW As Single
        Public RiscNoiseR As Single
        Public RiscNoiseCriteria As Single
        Public RiscThrowDistance As Single
    End Structure

    ''' <summary>
    ''' 21 × 13 strings, all Nothing until assigned.
    ''' </summary>
    Public Txts(20, 12) As String

    ''' <summary>
    ''' Backing fields for ERROR_MESSAGE and er; writes through the properties are the ones that can
    ''' be logged.
    ''' </summary>
    Private xERROR_MESSAGE As String
    Private x_er As String

    Public Property ERROR_MESSAGE() As String
        Get
            Return xERROR_MESSAGE
        End Get
        Set(ByVal value As String)
            ' Logging needs both flags and a changed value; the new value is stored either way. VB
            ' compares Nothing and "" as equal, so setting "" when the field is still Nothing logs
            ' nothing, and assigning the same text twice logs only once.
            If ISDLL And DO_LOG_MESSAGES_OUTPUT AndAlso value <> xERROR_MESSAGE Then
                Utils.AddTo_LOG_MESSAGES("ERROR_MESSAGE = " & value)
            End If
            xERROR_MESSAGE = value
        End Set
    End Property

    Public Property er() As String
        Get
            Return x_er
        End Get
        Set(ByVal value As String)
            ' Same gating as ERROR_MESSAGE: both flags must be set and the value must differ, with
            ' the Nothing-equals-"" comparison rule applying.
            If ISDLL And DO_LOG_MESSAGES_OUTPUT AndAlso value <> x_er Then
                Utils.AddTo_LOG_MESSAGES("er = " & value)
            End If
            x_er = value
        End Set
    End Property

    Public PSE As Single
    Public t1 As Single
    Public SIC As Single
    Public SicPerc As Single
    Public P As Single
    ''' <summary>
    ''' These are module-level variables, separate from the TS and TE fields inside DatiFunz.
    ''' </summary>
    Public TS, TE, TU As Single
    Public QW, dpw, L_A_T, PR, IDPW As Single
    ''' <summary>
    ''' The single trailing As makes all ten names Single.
    ''' </summary>
    Public Sconto, TOL, TO1, F860, F10, F3600, FattPrezzo, FattPrezz1, FattPrezz2, FattCap2R As Single

    Public LRec, Pez, Fun, UniMis As Short
    ''' <summary>
    ''' All seven names are Short. CoilType here is distinct from the CoilType field in
    ''' InpDatEachUnit.
    ''' </summary>
    Public IsTotPower, IsAirRh, IsAirTh, IsWaterTemp, IsWaterFlow, IsWaterDrop, CoilType As Short
    Public NR As Single
    Public CalcH2OApplicazione, CalcH2O_Batt_ec, FirstMd, LastMd, DatiStd, MinQwR, MinQwW, LEF As Short
    Public TopMarg1, TopMarg2, LeftMarg, RightMarg, BottomMarg As Short
    Public NLM, NT, TubiSaltati As Short
    Public FattSicu, LungEquiv, PassoAlette, AirFlow, MotorWatt As Single

    Public SySinf As SySinfData
    Public NC, Lpacco, LinLen, PG, Indent, Paragraf As Short

    Public DownToler, UpToler As Short
    Public yRisc, yRaff, AutoWaterFlow As Short
    Public Lang, HPLaserJet, FirstColor, SecondColor, Video As Short
    Public TextVer As Short
    Public ymin, y2min, ymax, y2max, KcalPermit, DeltaAltCrystal As Short
    Public mdIdx As Short
    Public Const LastTxts As Integer = 19
    Public ActualPos As Short

    Public HLPfile, ExitNam, AnnullaNam, OkNam, ProjArchiv As String
    Public NumOfRows As Short
    Public BKCOL, ForSave, SaveTexts, SavePdf, RevisioCalc As Short

    Public VelocNam(4) As String
    Public VelocNam_CRC_ECM(5) As String
    Public VelocNam_CRC_CCN(5) As String
    Public VelocNam_CRS(5) As String
    ''' <summary>
    ''' Upper bounds differ per series (4, 5, 6 or 20), so a speed index valid for one array can
    ''' exceed another.
    ''' </summary>
    Public VelocNam_CRS_ECM(20) As String
    Public VelocNam_CRS_ECM_19(20) As String
    Public VelocNam_CRS_ECM_ResaMax(6) As String
    Public VelocNam_MTO(5) As String
    Public VelocNam_CRS_ECM_Scelta(6) As String
    Public VelocNam_By_VOLTS As String
    Public VOLT_INTERPOLATION_INDEX As Short
    Public VOLT_INTERPOLATION_FACTOR As Single

    Public Shown_Speeds(24) As String

    Public ShortVelocNam(3) As String

    Public RaffText As String
    Public idxRaffText As Short

    Public isCDROM As Short
    Public WORKINGDISK As String

    Public IsLangItalian As Boolean

    Public l1Txt(24) As String
    Public l2Txt(24) As String
    Public l3Txt(24) As String
    Public L1Msg(24) As String

    Public ProgressShown As Boolean

    Public ModulePath As String

    ''' <summary>
    ''' Read by the ERROR_MESSAGE and er setters to decide whether changes are logged.
    ''' </summary>
    Public ISDLL As Boolean


    Public WordUnavailableMsg As String
    Public ExcelUnavailableMsg As String


    Public CoilIdxEcoH2o As Short
    Public CalcH2OOttim As Short
    Public EcoCoilsTypeoutput As Short

    Public yPrimFun, ySecFun As Short
    ''' <summary>
    ''' Declared As Object, so under Option Strict Off calls on it are resolved at run time and a
    ''' wrong member name fails only when it runs.
    ''' </summary>
    Public CalcH2O As Object
    Public CalcGrid_LandScape As Boolean

    Public Const Unavailable_NOT_TESTED As String = "NOT_TESTED"

    Public Static_Press_From_Dll_Input As Single
    Public ResamaxModel_From_Dll_Input As Integer

    Public Path_Of_Database_from_DLL As String
    Public Database_is_found As Boolean
    ''' <summary>
    ''' DO_LOG_MESSAGES_OUTPUT is the second flag the ERROR_MESSAGE and er setters check before
    ''' logging.
    ''' </summary>
    Public LOG_MESSAGES As String
    Public DO_LOG_MESSAGES_OUTPUT As Boolean
    Public ColdWaterFlow_ls As Single
    Public HotWaterFlow_ls As Single
    Public ErrProvd2Message(17) As String
    Public LeavingAirTemp As Single

    ''' <summary>
    ''' All twenty-one index variables are Short and start at 0 until assigned.
    ''' </summary>
    Public idxRAFFREDD, idxRaffPR, idxRaffPS, idxRaffM3h, idxRaffDbA, idxRaffTS, idxUR1, idxTH, idxRaffTE, idxRaffITU, idxRaffIQW, idxRaffIDPW, idxRISCALD, idxRiscPS, idxRiscM3h, idxRiscDbA, idxRiscTS, idxRiscTE, idxRiscITU, idxRiscIQW, idxRiscIDPW As Short

    Public NumberOfExternalPressures As Short
End Module
