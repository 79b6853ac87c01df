Option Strict Off
Option Explicit On

Module COILS_Converter
    Dim AllowedARIGeom As Short, I As Short
    Dim f As String
    '----------------------------------------------------------------
    'Converte dati COILS in dati per sorgente Ari
    'Valuta l'ammissibilit‡ del dati in ingresso
    'A fine routine ARI contiene tutti i dati per sorgente ARI
    '----------------------------------------------------------------
    Public Sub Converter()
        ARI.PressedKey = 4
        ARI.QUEF = 0.0#
        ARI.QADRY = 0.0#
        ARI.X = 0.0#
        ARI.FF = 0.0#
        'Legge dati da plank_inp
        TakeDataFromDatiDat()
        'Restituisce dati a Plankinput
        DatiAtExit()
        ARI.IsSteamCoil = 0
        ' Must run after TakeDataFromDatiDat, because for steam or freon it overwrites TW1, TW2
        ' and WWI.
        HiPrefixed()
        'Attribuzioni per geometria bare_tube
        If ARI.FinSpac < 0.1 Then Call BareTubeParm()
        'Ammettibilit‡ geometria
        AllowedGeom()
        If Not AllowedARIGeom Then
            NotAllowedGeom()
            Exit Sub
        End If
    End Sub

    Private Sub WrongMat()
        ARI.ErMesg = "NOT ALLOWED: COIL MATERIAL"
        ' Every error path sets PressedKey to 10, replacing the 4 set at the start.
        ARI.PressedKey = 10
    End Sub

    Private Sub NotAllowedGeom()
        ARI.ErMesg = "NOT ALLOWED: COIL GEOMETRY"
        ARI.PressedKey = 10
    End Sub


    'Prende i dati forniti da Plank
    Private Sub TakeDataFromDatiDat()
        'Convert COILS Geo-codes in ARI codes
        I = ConvGeoData()
        'for the time being I = 0 is the normal Return code
        If I = 1 Then
            NotAllowedGeom()
            Exit Sub
        End If
        If I = 2 Then
            WrongMat()
            Exit Sub
        End If
        'The following to be sure that ss cp is not used
        ' TBU1 could be used in the future
        If DecP(ARI.Dati.TBU1) < 0.0# Then
            ' A negative TBU1 flags special cp. In that case UR1I and T1wb are forced to 0 below.
            ARI.IsSpecialCp = -1
        Else
            ARI.IsSpecialCp = 0
        End If
        'Rc is assumed =0.0
        If DecP(ARI.Dati.RC) Then
            ARI.ErMesg = "Rc fix not admitted"
            ARI.PressedKey = 10
            Exit Sub
        End If
        'Valuta presenza Glycol e se gli viene inviato il valore specifico
        If ARI.FluidoInt = ARI.FluidCod.Olio Then
            ARI.DensGlycol = ARI.PesoSpecif
            ' 4.186 converts kcal/kg.K to kJ/kg.K, and 0.86 converts kcal/m.h.K to W/m.K.
            ARI.CpGlycol = ARI.CalSpecif * 4.186
            ARI.kGlycol = ARI.LiqConductiv / 0.86
            ARI.VisGlycol = ARI.VIS
            ARI.TubeWallVisc = ARI.VIS
        ElseIf ARI.FluidoInt = ARI.FluidCod.Speciale Then
            Call ConverPhysicalProp()
        ElseIf ARI.FluidoInt = ARI.FluidCod.Vapore Or _
          ARI.FluidoInt = ARI.FluidCod.Freon Or _
          ARI.FluidoInt = ARI.FluidCod.Acqua Or _
          ARI.FluidoInt >= &H5 Then
            'Nulla do fare
        Else
            FluidNotAdmitted()
            Exit Sub
        End If
        ARI.UR1I = DecP(ARI.Dati.UR1)
        If ARI.IsSpecialCp Then
            ARI.UR1I = 0.0#
        End If
        ARI.T1wb = DecP(ARI.Dati.TBU1)
        'Check if spray coil
        If ARI.Dati.TBU2 = "Spr.C." Then
            ARI.IsSprayCoil = -1
        Else
            ARI.IsSprayCoil = 0
        End If
        If ARI.IsSpecialCp Then 'Avoid use of TBU1
            ARI.T1wb = 0.0#
        End If
        'Temperatura acqua in ingresso
        ARI.TW1 = DecP(ARI.Dati.TE)
        If ARI.TW1 = 0.0# Then
            ' A zero inlet water temperature falls back to ARI.TE.
            ARI.TW1 = ARI.TE
        End If
        'Temperatura acqua in uscita
        ARI.TW2 = DecP(ARI.Dati.TU)
        ARI.PS = DecP(ARI.Dati.PRESSARIA)
        ARI.UDB = DecP(ARI.Dati.t2)
        ARI.URH = DecP(ARI.Dati.UR2)
        ' Values above 100 are read as an altitude, not a pressure. At 333 the factor is 0.9671,
        ' which gives about 979.9 after the scaling to 1013.25 below.
        If ARI.PS > 100.0# Then
            'Tentative formula to convert alt in ta std press
            ARI.PS = 0.9671052631578947 * Math.Exp(-0.000112809 * (ARI.PS - 333.0#))
        Else
            ' Values up to 100 are pressures in atm, or in bar with SI units. For example, 1 bar
            ' gives 1 / 1.01325 * 1013.25 = 1000.
            If ARI.SIUnits Then
                ARI.PS = ARI.PS / 1.01325
            End If
        End If
        ARI.PS = ARI.PS * 1013.25
        ' A zero or negative result falls back to the standard 1013.25.
        If ARI.PS <= 0.0# Then
            ARI.PS = 1013.25
        End If
        ' The sign of J1 selects its meaning. A negative J1 is a humidity ratio in g/kg, so -8
        ' gives X = 0.008. A positive J1 is an enthalpy, and zero means no humidity data.
        ARI.X = -DecP(ARI.Dati.J1) / 1000.0#
        If ARI.X > 0.0# Then
            'Calcola UR se X ha un valore
            ARI.Pbatter = ARI.PS
            ARI.UR = ARIRelHum(ARI.t1, ARI.X, ARI.Pbatter)
            ARI.UR1I = ARI.UR
        ElseIf ARI.X < 0.0# Then
            'Calcola X se X ha un valore e UR no
            ARI.J1 = DecP(ARI.Dati.J1)
            ' With SI units the enthalpy is divided by 4.186 before AbsHumid2 uses it.
            If ARI.SIUnits Then ARI.J1 = ARI.J1 / 4.186
            ARI.X = AbsHumid2(ARI.t1, ARI.J1)
            ARI.Pbatter = ARI.PS
            ARI.UR = ARIRelHum(ARI.t1, ARI.X, ARI.Pbatter)
            ARI.UR1I = ARI.UR
        Else
            'Se nessuno dei due valori e` presente
            ARI.X = 0.0#
        End If
        'Add Ari prefixed data
        'Change unit
        If DecP(ARI.Dati.kgh) > 0.0# Then
            If ARI.SIUnits Then
                ARI.WA60 = DecP(ARI.Dati.kgh) * 1000.0#
            Else
                ARI.WA60 = DecP(ARI.Dati.kgh) / 3.6
            End If
        ElseIf ARI.UNITS = 1 Then
            ' KGM3 / 1.2 scales the flow to standard air at 1.2 kg/m3. For example, 1000 m3/h at
            ' 1.2 kg/m3 gives QADRY = 1000 outside UNITS = 1.
            ARI.QADRY = DecP(ARI.Dati.m3h) * ARI.KGM3 / 1.2 * 3600.0#
            ARI.WA60 = DecP(ARI.Dati.m3h) * ARI.KGM3 * 1000.0#
        Else
            ARI.QADRY = DecP(ARI.Dati.m3h) * ARI.KGM3 / 1.2
            ARI.WA60 = DecP(ARI.Dati.m3h) * ARI.KGM3 / 3.6
        End If
        If ARI.SIUnits Then
            ARI.FF = DecP(ARI.Dati.FF)
        Else
            ARI.FF = DecP(ARI.Dati.FF) * 0.86
        End If
        If ARI.SIUnits Then
            ARI.WWI = DecP(ARI.Dati.litrih)
        Else
            ARI.WWI = DecP(ARI.Dati.litrih) / 3600.0#
        End If
        If ARI.SIUnits Then
            ARI.QT = DecP(ARI.Dati.KCALH) * 1000.0#
        Else
            ARI.QT = DecP(ARI.Dati.KCALH) / 0.86
        End If
        ' With no capacity given, KCAL / 0.86 is used. This applies when cooling without an outlet
        ' humidity, or when the water is warmer than the air.
        If ARI.QT <= 0.0# And ARI.TW1 < ARI.t1 And ARI.URH = 0.0# Then
            ARI.QT = ARI.KCAL / 0.86
        End If
        If ARI.QT <= 0.0# And ARI.TW1 > ARI.t1 Then
            ARI.QT = ARI.KCAL / 0.86
        End If
        ARI.GycolPerc = DecP(ARI.Dati.Perc)
        ARI.GlycolTwmInp = ARI.TempMed
    End Sub

    'Prende i dati se il campo ProBrand = nome specifico
    Private Sub ConverPhysicalProp()
        ARI.DensGlycol = DecP(ARI.Dati.PesoSpec)     'Kg/m3
        If ARI.DensGlycol < 0.0# Then
            ' A negative density is divided by 1000 and made positive, so -1050 becomes 1.05.
            ARI.DensGlycol = -ARI.DensGlycol / 1000.0#
        End If
        ARI.CpGlycol = DecP(ARI.Dati.calSpec)        'kcal/Kg.K oppure kj/Kg.K
        ARI.kGlycol = DecP(ARI.Dati.conducib)
        ARI.VisGlycol = DecP(ARI.Dati.viscos)
        ARI.TubeWallVisc = ARI.VisGlycol
        ' With SI units the values are used as given. Otherwise they are converted from kcal
        ' units.
        If ARI.SIUnits Then
        Else
            ARI.CpGlycol = ARI.CpGlycol * 4.186 'kcal/kg.K-->kJ/kg.K
            ARI.kGlycol = ARI.kGlycol / 0.86   'kcal/m.h.K-->W/m.K
        End If
    End Sub

    Private Sub FluidNotAdmitted()
        ARI.ErMesg = "TUBE SIDE FLUID TYPE NOT ADMITTED"
        ARI.PressedKey = 10
    End Sub

    'Trasferimento dei dati ARI alle strutture 'Dati..."

    Private Sub DatiAtExit()
        CalcBondResistance()   'In Valute
        f = UCase$(ARI.ErMesg)
        I = InStr(f, "WRONGMAT")
        If I > 0 Then
            WrongMat()
        End If
        ' This adds to the FF set in TakeDataFromDatiDat, so it must run after it. Running it
        ' earlier would lose the bond resistance.
        ARI.FF = ARI.BondResistance + ARI.FF 'For coils use Ari fouling factor for each side
    End Sub


    'Adds Hi specific to ARI module
    Private Sub HiPrefixed()
        'Aggiunta valore prefissato
        ARI.HiInput = 0.0#
        If ARI.FluidoInt = ARI.FluidCod.Vapore Then ARI.IsSteamCoil = -1     'if acqua in forma gas
        'Nel caso di freon o vapore
        If ARI.FluidoInt = ARI.FluidCod.Vapore Or ARI.FluidoInt = ARI.FluidCod.Freon Then
            'Se vapore l'acqua e' condensata
            ARI.WWI = 0.0#
            If ARI.HeatOrCool = 1 Then
                ARI.TW1 = ARI.FluidSaturTempAtDewPoint
                ARI.TW2 = ARI.TempCondOut
                ARI.HiInput = ARI.Hinternal / 0.86
            Else
                ARI.TW1 = ARI.TempEvapoInlet
                ARI.TW2 = ARI.FluidSaturTempAtDewPoint
                ARI.HiInput = ARI.Hinternal / 0.86
            End If
        End If
    End Sub


    'Setta ammissibilit‡ della geometria
    Private Sub AllowedGeom()

        AllowedARIGeom = True
        ' A coil with NF = 0 is always accepted, before any TurboFin or spacing check.
        If ARI.NF = 0.0# Then Exit Sub
        'Se oggetto e` Turbofin valuta geo in funzione della virtual spacing
        If ARI.IsTurboFin Then AllowedARIGeom = False
        If ARI.Geometria = ARI.GeoCod.P6016 Or ARI.Geometria = ARI.GeoCod.P4016 Then
            If ARI.FinSpac > 8.1 Then AllowedARIGeom = False
            If ARI.FinSpac < 1.5 Then AllowedARIGeom = False
        ElseIf ARI.Geometria = ARI.GeoCod.P2522 Or ARI.Geometria = ARI.GeoCod.P2525 Then 'NON USATA
        ElseIf ARI.Geometria = ARI.GeoCod.P3016 Then
            If ARI.FinSpac > 5.1 Then AllowedARIGeom = False
            If ARI.FinSpac < 1.5 Then AllowedARIGeom = False
        ElseIf ARI.Geometria = ARI.GeoCod.P3012 Then     'sinonimo di sinusoidale
            If ARI.FinSpac > 4.1 Then AllowedARIGeom = False
            If ARI.FinSpac < 1.5 Then AllowedARIGeom = False
            'Ari 410-67-M non valuto doble-Finned coil e Bare coil tubes
        ElseIf ARI.Geometria = ARI.GeoCod.P6021 Then 'x tubo in rame acciaio triangolare
            If ARI.TubMat = ARI.TubCod.FeZn Then    'Bare tube
                If ARI.FinSpac > 13.1 Then AllowedARIGeom = False
                If ARI.FinSpac < 3.9 Then AllowedARIGeom = False
            ElseIf ARI.FinMat = ARI.FinCod.Fe Or ARI.FinMat = ARI.FinCod.Aisi304 Or ARI.FinMat = ARI.FinCod.Aisi316 Then 'Real fin config
                If ARI.FinSpac > 13.1 Then AllowedARIGeom = False
                If ARI.FinSpac < 2.4 Then AllowedARIGeom = False
            Else
                If ARI.FinSpac > 13.1 Then AllowedARIGeom = False
                If ARI.FinSpac < 1.9 Then AllowedARIGeom = False
            End If
        Else
            ' Any geometry code not listed, P2522 and P2525 included, is rejected.
            AllowedARIGeom = False
        End If

    End Sub

End Module
