' Maps a device name to one unit's SolraVikSetting by comparing the trimmed name with each unit's
' hardware-number and serial-number constants in a single If/ElseIf chain, then calling that
' unit's builder function to produce the setting. The lookup keeps no state of its own between
' calls; each call runs the chain afresh and returns whatever the chosen builder gives. Besides
' the real units, the literal "SIM" selects a simulator setup, and every unmatched name falls
' through to default settings for one electronic type.
Imports Common.Utilities

Namespace CytoSettings

    Partial Public Module Machines

        ''' <summary>
        ''' Returns the configuration of the unit whose hardware number or serial number equals the
        ''' trimmed name. Branches are tested top to bottom and the first match wins, so if two
        ''' units ever share a number, the earlier branch decides. Anything not matched gets the
        ''' Garrinor defaults rather than an error.
        ''' </summary>
        Public Function getCytoSettings(deviceName As String) As SolraVikSetting
            ' The name is logged before trimming, so the log shows any surrounding spaces the
            ' caller passed in, which helps explain a name that then misses every branch.
            _log.DebugFormat("getCytoSettings(deviceName={0})", deviceName)
            ' Trim removes leading and trailing white space only, so " 1234 " becomes "1234" and
            ' can match, while inner spaces or other formatting still miss every branch. A Nothing
            ' argument makes this call throw NullReferenceException before any branch is tested.
            deviceName = deviceName.Trim()
            ' Every branch either assigns s or returns at once, and the Else assigns defaults, so
            ' s is always set by a builder before the final Return.
            Dim s As SolraVikSetting = Nothing
            ' Each unit matches on either of its two numbers. VB's Or evaluates both comparisons
            ' even when the first is already true; with plain string comparisons that only costs
            ' time. The GeorgeDefault branch further down uses OrElse instead.
            If deviceName = URI_HardwareNr Or deviceName = URI_SerNr Then
                s = URI()
            ElseIf deviceName = MireTo_GALTETO_HardwareNr Or deviceName = MireTo_GALTETO_SerNr Then
                s = MireTo_GALTETO()
            ElseIf deviceName = ALTEREL_HardwareNr Or deviceName = ALTEREL_SerNr Then
                s = ALTEREL()
            ElseIf deviceName = Eijsden_HardwareNr Or deviceName = Eijsden_SerNr Then
                s = Eijsden()
            ElseIf deviceName = LelystadII_HardwareNr Or deviceName = LelystadII_SerNr Then
                s = LelystadII()
            ElseIf deviceName = DALDAVEL_TBA_HardwareNr Or deviceName = DALDAVEL_TBA_SerNr Then
                s = DALDAVEL_TBA()
            ElseIf deviceName = Connecticut_HardwareNr Or deviceName = Connecticut_SerNr Then
                ' Here and in several branches below, the constant prefix and the builder called
                ' differ: Connecticut numbers build Galdera. When changing a unit's setup, edit
                ' the builder named in its branch, not one guessed from the constant name.
                s = Galdera()
            ElseIf deviceName = FJTest1_HardwareNr Or deviceName = FJTest1_SerNr Then
                s = FJTest1()
            ElseIf deviceName = FJTest2_HardwareNr Or deviceName = FJTest2_SerNr Then
                s = FJTest2()
            ElseIf deviceName = FJTest3_HardwareNr Or deviceName = FJTest3_SerNr Then
                s = FJTest3()
            ElseIf deviceName = FJTest4_HardwareNr Or deviceName = FJTest4_SerNr Then
                s = FJTest4()
            ElseIf deviceName = EvdeRix_HardwareNr Or deviceName = EvdeRix_SerNr Then
                s = EvdeRix()
            ElseIf deviceName = cytodoosje_HardwareNr Or deviceName = cytodoosje_SerNr Then
                s = cytodoosje()
            ElseIf deviceName = EvdeRix_buoy_HardwareNr Or deviceName = EvdeRix_buoy_SerNr Then
                s = EvdeRix_buoy()
            ElseIf deviceName = QingPu_SerNr Or deviceName = QingPu_HardwareNr Then
                s = IxraNex()
            ElseIf deviceName = Valrito_HardwareNr Or deviceName = Valrito_SerNr Then
                s = Javier()
            ElseIf deviceName = ZALBENIX_HardwareNr Or deviceName = ZALBENIX_SerNr Then
                s = ZALBENIX()
            ElseIf deviceName = Melravan_HardwareNr Or deviceName = Melravan_SerNr Then
                s = Melravan()
            ElseIf deviceName = Melravan_Cuidad_Real_HardwareNr Or deviceName = Melravan_Cuidad_Real_SerNr Then
                s = Melravan_Cuidad_Real()
            ElseIf deviceName = Melravan_Ralsaren_HardwareNr Or deviceName = Melravan_Ralsaren_SerNr Then
                s = Melravan_Ralsaren()
            ElseIf deviceName = Zalvibex_HardwareNr Or deviceName = Zalvibex_SerNr Then
                s = Lotty()
            ElseIf deviceName = Leon_HardwareNr Or deviceName = Leon_SerNr Then
                s = Leon()
            ElseIf deviceName = MireTo_Demo_HardwareNr Or deviceName = MireTo_Demo_SerNr Then
                s = MireTo_Demo()
            ElseIf deviceName = ZALRIZA_HardwareNr Or deviceName = ZALRIZA_SerNr Then
                s = ZALRIZA()
            ElseIf deviceName = ALVELIN_HardwareNr Or deviceName = ALVELIN_SerNr Then
                s = ALVELIN()
            ElseIf deviceName = Galraren_HardwareNr Or deviceName = Galraren_SerNr Then
                s = Galraren()
            ElseIf deviceName = Selratro_HardwareNr Or deviceName = Selratro_SerNr Then
                s = Selratro()
            ElseIf deviceName = MarseilleII_HardwareNr Or deviceName = MarseilleII_SerNr Then
                s = MarseilleII()
            ElseIf deviceName = MarseilleIII_HardwareNr Or deviceName = MarseilleIII_SerNr Then
                s = MarseilleIII()
            ElseIf deviceName = MaryLand_HardwareNr Or deviceName = MaryLand_SerNr Then
                s = MaryLand()
            ElseIf deviceName = MireTo_GARVILIO_HardwareNr Or deviceName = MireTo_GARVILIO_SerNr Then
                s = MireTo_GARVILIO()
            ElseIf deviceName = ALDALIX_HardwareNr Or deviceName = ALDALIX_SerNr Then
                s = ALDALIX()
            ElseIf deviceName = ZENDENIX_HardwareNr Or deviceName = ZENDENIX_SerNr Then
                s = ZENDENIX()
            ElseIf deviceName = ZENLEZO_HardwareNr Or deviceName = ZENLEZO_SerNr Then
                s = ZENLEZO()
            ElseIf deviceName = Rimouski_HardwareNr Or deviceName = Rimouski_SerNr Then
                s = Rimouski()
            ElseIf deviceName = Caldenia_HardwareNr Or deviceName = Caldenia_SerNr Then
                s = Caldenia()
            ElseIf deviceName = Mireto_GALROBEX_HardwareNr Or deviceName = Mireto_GALROBEX_SerNr Then
                s = Mireto_GALROBEX()
            ElseIf deviceName = ALVOLIO_ALVILIX_HardwareNr Or deviceName = ALVOLIO_ALVILIX_SerNr Then
                s = ALVOLIO_ALVILIX()
            ElseIf deviceName = Sorter_HardwareNr Or deviceName = Sorter_SerNr Then
                s = Sorter()
            ElseIf deviceName = IxroRio_HardwareNr Or deviceName = IxroRio_SerNr Then
                s = IxroRio()
            ElseIf deviceName = Mireto_PELSAVIK_HardwareNr Or deviceName = Mireto_PELSAVIK_SerNr Then
                s = Mireto_PELSAVIK()
            ElseIf deviceName = MagdeBurg1_HardwareNr Or deviceName = MagdeBurg1_SerNr Then
                s = MagdeBurg1()
            ElseIf deviceName = MagdeBurg2_HardwareNr Or deviceName = MagdeBurg2_SerNr Then
                s = MagdeBurg2()
            ElseIf deviceName = Tartu_HardwareNr Or deviceName = Tartu_SerNr Then
                s = Tartu()
            ElseIf deviceName = TORTEZO_HardwareNr Or deviceName = TORTEZO_SerNr Then
                s = TORTEZO()
            ElseIf deviceName = MireTo_Xiamen_HardwareNr Or deviceName = MireTo_Xiamen_SerNr Then
                s = MireTo_Xiamen()
            ElseIf deviceName = UVMon_HardwareNr Or deviceName = UVMon_SerNr Then
                ' The UVMon numbers build the MelbeVex setting, another case where the constant
                ' name and builder name differ.
                s = MelbeVex()
            ElseIf deviceName = Mellador_HardwareNr Or deviceName = Mellador_SerNr Then
                s = Mellador()
            ElseIf deviceName = Welmelor_HardwareNr Or deviceName = Welmelor_SerNr Then
                s = Welmelor()
            ElseIf deviceName = Jalrevan_HardwareNr Or deviceName = Jalrevan_SerNr Then
                s = Jalrevan()
            ElseIf deviceName = BelteTra_HardwareNr Or deviceName = BelteTra_SerNr Then
                ' BelteTra, Jiangsu, Tunesia, Geneva, Guangxi, CAEN, Vienna and Nanjing numbers
                ' likewise build settings under other names: Bar_Dordeza, Zaltadex, Cysaza,
                ' Renbevik, Garnetia, Renvolor, Galmevia and Privonia.
                s = Bar_Dordeza()
            ElseIf deviceName = Jiangsu_HardwareNr Or deviceName = Jiangsu_SerNr Then
                s = Zaltadex()
            ElseIf deviceName = Obrobex_HardwareNr Or deviceName = Obrobex_SerNr Then
                s = Obrobex()
            ElseIf deviceName = ALTEREL_II_HardwareNr Or deviceName = ALTEREL_II_SerNr Then
                s = ALTEREL_II()
            ElseIf deviceName = Tunesia_HardwareNr Or deviceName = Tunesia_SerNr Then
                s = Cysaza()
            ElseIf deviceName = LORDETEC_I_HardwareNr Or deviceName = LORDETEC_I_SerNr Then
                s = LORDETEC_I()
            ElseIf deviceName = LORDETEC_II_HardwareNr Or deviceName = LORDETEC_II_SerNr Then
                s = LORDETEC_II()
            ElseIf deviceName = Geneva_HardwareNr Or deviceName = Geneva_SerNr Then
                s = Renbevik()
            ElseIf deviceName = Guangxi_HardwareNr Or deviceName = Guangxi_SerNr Then
                s = Garnetia()
            ElseIf deviceName = Forestry_HardwareNr Or deviceName = Forestry_SerNr Then
                s = Forestry()
            ElseIf deviceName = Jalretro_HardwareNr Or deviceName = Jalretro_SerNr Then
                s = Jalretro()
            ElseIf deviceName = PRITAREX_HardwareNr Or deviceName = PRITAREX_SerNr Then
                s = PRITAREX()
            ElseIf deviceName = CAEN_HardwareNr Or deviceName = CAEN_SerNr Then
                s = Renvolor()
            ElseIf deviceName = PRIDATO_HardwareNr Or deviceName = PRIDATO_SerNr Then
                s = PRIDATO()
            ElseIf deviceName = Vienna_HardwareNr Or deviceName = Vienna_SerNr Then
                s = Galmevia()
            ElseIf deviceName = ULCOII_HardwareNr Or deviceName = ULCOII_SerNr Then
                s = ULCOII()
            ElseIf deviceName = VelrolorI_HardwareNr Or deviceName = VelrolorI_SerNr Then
                s = VelrolorI()
            ElseIf deviceName = VelrolorII_HardwareNr Or deviceName = VelrolorII_SerNr Then
                s = VelrolorII()
            ElseIf deviceName = Nanjing_HardwareNr Or deviceName = Nanjing_SerNr Then
                s = Privonia()
            ElseIf deviceName = PRIRIRA_HardwareNr Or deviceName = PRIRIRA_SerNr Then
                s = PRIRIRA()
            ElseIf deviceName = TALMEVEL_HardwareNr Or deviceName = TALMEVEL_SerNr Then
                ' From here down to the marker, branches return the builder's result at once
                ' instead of assigning s. Nothing runs between End If and the final Return, so the
                ' outcome is the same either way. Any step later added before that Return would be
                ' skipped for these units only.
                Return TALMEVEL()
            ElseIf deviceName = GalteTra_HardwareNr Or deviceName = GalteTra_SerNr Then
                Return GalteTra()
            ElseIf deviceName = CALVOLIX_HardwareNr Or deviceName = CALVOLIX_SerNr Then
                Return CALVOLIX()
            ElseIf deviceName = MELROVIA_HardwareNr Or deviceName = MELROVIA_SerNr Then
                Return MELROVIA()
            ElseIf deviceName = ELNOREN_HardwareNr Or deviceName = ELNOREN_SerNr Then
                ' ELNOREN, FENLEFEN and BELTARIX numbers map to the CAFS, PUCC and MPIC builders
                ' respectively.
                Return CAFS()
            ElseIf deviceName = FENLEFEN_HardwareNr Or deviceName = FENLEFEN_SerNr Then
                Return PUCC()
            ElseIf deviceName = BELTARIX_HardwareNr Or deviceName = BELTARIX_SerNr Then
                Return MPIC()
            ElseIf deviceName = DaldavelMarkerMeer_HardwareNr Or deviceName = DaldavelMarkerMeer_SerNr Then
                Return DaldavelMarkermeer()
                ' <<<<<<<<<<<<<<<<<<  COPY-PASTE POINT  >>>>>>>>>>>>>>>>>>>>>>>>>>>
            ElseIf deviceName = GeorgeDefault.HardwareNr OrElse deviceName = GeorgeDefault.SerialNumber Then
                s = GeorgeDefault()
            ElseIf deviceName = "SIM" Or deviceName = "SIM" Then
                s = Simulator()
            Else
                ' Any name not matched above lands here, so a mistyped or new unit number quietly
                ' gets the Garrinor defaults. Those are not that unit's own setup, and only the
                ' debug log shows which name was asked for.
                s = Defaults(ElectronicType.Garrinor)

            End If
            ' Returns the setting chosen above, either a unit's builder result or the Garrinor
            ' defaults. Only the branches that return directly bypass this line.
            Return s
        End Function

    End Module

End Namespace
