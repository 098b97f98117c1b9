' Defines the fixed identity of every supported instrument, plus one check that a device name is a
' recognised hardware number. Each machine is a pair of string constants, a serial number and a
' hardware number, and the two are linked only by the shared prefix of their names.
' isKnownSolraVikHardwareNr does not search these constants itself. It asks getCytoSettings for
' the settings that belong to the given name and checks that the returned HardwareNr is the same
' string. A module-level logger and a writable SimulateSerialNumber field are shared state for any
' code that uses this partial module.
#Region "Imports"

Imports log4net
#End Region

Namespace CytoSettings
Partial Public Module Machines

	' Documentation about Machine and User functions:
	'	User functions. Defines when functions have to be turned on or off.
	'			Based on user level and Machine functions (these have to be true!).
	'	Machine functions. Typically functions that only change when new hardware is purchased, so hard coded for individual instruments.
	'		You can change them by changing serial numbers of Machines.vb, but you will lose control on robustness of your machine.


#Region "Config file"

	''' <summary>
	''' The logger name comes from reflection on the declaring type, so it is the Machines module
	''' itself. Renaming the module changes the logger name without any edit to this line.
	''' </summary>
	Private _log As ILog = LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

	''' <summary>
	''' This is a public, mutable module field that any caller can overwrite at run time, unlike the
	''' Const identifiers below. It starts out as an empty string.
	''' </summary>
	Public SimulateSerialNumber As String = ""


#End Region

#Region "isKnownSolraVikHardwareNr"
	''' <summary>
	''' The answer depends wholly on what getCytoSettings returns for the name. A name counts as
	''' known only when the settings looked up for it report that same name as their HardwareNr.
	''' </summary>
	Public Function isKnownSolraVikHardwareNr(deviceName As String) As Boolean
		' Worked example: passing "FTCTT76G" returns True only if
		' getCytoSettings("FTCTT76G").HardwareNr is "FTCTT76G". If the lookup yields settings
		' carrying any other HardwareNr, the result is False. That covers settings that belong to
		' a different machine or carry a default.
		Return getCytoSettings(deviceName).HardwareNr = deviceName
	End Function
#End Region

End Module

#Region "Machine ID's"
Partial Public Module Machines 'Machine code

#Region "Machine ID's"

	'Also set serial numbers in sample settings (ZH_SampleSettings.vb)
	Public Const Galraren_SerNr As String = "CS-2006-18"
	''' <summary>
	''' Every machine follows this pattern: a _SerNr constant and a _HardwareNr constant with an
	''' identical prefix. When adding a machine, declare both, give them the same prefix, and also
	''' add the entries that the comment above points to.
	''' </summary>
	Public Const Galraren_HardwareNr As String = "FTCTT76G"

	''' <summary>
	''' Blank lines and grouping between pairs carry no meaning. Order is irrelevant to the
	''' compiler, and any code that uses these values refers to them by name.
	''' </summary>
	Public Const Connecticut_SerNr As String = "CS-2008-24"
	Public Const Connecticut_HardwareNr As String = "FTE1JRMZ"
	Public Const EvdeRix_SerNr As String = "CS-2007-16"
	Public Const EvdeRix_HardwareNr As String = "DPTNIR44"
	Public Const EvdeRix_buoy_SerNr As String = "CS-2005-11"
	Public Const EvdeRix_buoy_HardwareNr As String = "DPTNIQY2"
	Public Const cytodoosje_SerNr As String = "CS-2987-11"
	Public Const cytodoosje_HardwareNr As String = "A800cGc8"
	Public Const ALTEREL_SerNr As String = "CS-2008-21"
	Public Const ALTEREL_HardwareNr As String = "FTDXC4TP"
	Public Const Melravan_SerNr As String = "CS-2008-23"
	Public Const Melravan_HardwareNr As String = "FTE1JRXV"
	Public Const Melravan_Cuidad_Real_SerNr As String = "CS-2011-38"
	Public Const Melravan_Cuidad_Real_HardwareNr As String = "DPUL2MA6"

	''' <summary>
	''' Hardware numbers are not all the same length. This one has nine characters while
	''' Melravan_HardwareNr above has eight. Code that matches them should compare whole strings and
	''' make no assumption about length.
	''' </summary>
	Public Const Melravan_Ralsaren_SerNr As String = "CS-2011-39"
	Public Const Melravan_Ralsaren_HardwareNr As String = "FTUQURHMA"

	Public Const Selratro_SerNr As String = "CS-2006-13"
	Public Const Selratro_HardwareNr As String = "DPTNINPL"
	Public Const Bratador_SerNr As String = "CS-2010-29"
	Public Const Bratador_HardwareNr As String = "FTSF9T4G"
	Public Const Zalvibex_SerNr As String = "CS-2002-06"
	Public Const Zalvibex_HardwareNr As String = "FTDDKF0G"
	Public Const Valrito_SerNr As String = "CS-2013-47"
	Public Const Valrito_HardwareNr As String = "FTVR4WM6A"
	Public Const QingPu_SerNr As String = "CS-2013-61"
	Public Const QingPu_HardwareNr As String = "FTVV43OBA"

	Public Const ALVELIN_SerNr As String = "CS-2013-50"
	Public Const ALVELIN_HardwareNr As String = "FTVKW17SA"

	''' <summary>
	''' Numbered names such as MagdeBurg1 and MagdeBurg2 are separate, independent pairs with their
	''' own values. Anything that looks machines up by hardware number tells them apart only by
	''' those values.
	''' </summary>
	Public Const MagdeBurg1_SerNr As String = "CS-2011-40"
	Public Const MagdeBurg1_HardwareNr As String = "FTUR0ADXA"

	Public Const MagdeBurg2_SerNr As String = "CS-2011-41"
	Public Const MagdeBurg2_HardwareNr As String = "FTUR0A6ZA"

	Public Const Tartu_SerNr As String = "CS-2012-42"
	Public Const Tartu_HardwareNr As String = "DPTNIPSF"

	Public Const MarseilleII_SerNr As String = "CS-2010-33"
	Public Const MarseilleII_HardwareNr As String = "DPTNIO4P"

	Public Const MarseilleIII_SerNr As String = "CS-2012-48"
	Public Const MarseilleIII_HardwareNr As String = "FTWGYSJ1A"

	Public Const MaryLand_SerNr As String = "CS-2010-31"
	Public Const MaryLand_HardwareNr As String = "FTUR0A0OA"

	Public Const ZENLEZO_SerNr As String = "CS-2006-17"
	Public Const ZENLEZO_HardwareNr As String = "FTEIAU35"

	Public Const ZALRIZA_SerNr As String = "CS-2006-14"
	Public Const ZALRIZA_HardwareNr As String = "FTDDKEMP"

	Public Const ALDALIX_SerNr As String = "CS-2009-26"
	Public Const ALDALIX_HardwareNr As String = "FTE1JRTZ"

	Public Const Eijsden_SerNr As String = "CS-2013-54"
	Public Const Eijsden_HardwareNr As String = "FTUR09IXA"

	Public Const LelystadII_SerNr As String = "CS-2013-51"
	Public Const LelystadII_HardwareNr As String = "FTWGYTDBA"

	Public Const DALDAVEL_TBA_SerNr As String = "CS-2014-67"
	Public Const DALDAVEL_TBA_HardwareNr As String = "FTXOO098A"

	'Factory test units
	Public Const FJTest1_SerNr As String = "CS-2013-00"
	''' <summary>
	''' Factory test units are declared exactly like field instruments. Nothing in this module
	''' distinguishes them except their names, so any special handling for test units has to key on
	''' these specific constants.
	''' </summary>
	Public Const FJTest1_HardwareNr As String = "FTVT5FD9A"
	Public Const FJTest2_SerNr As String = "CS-2013-01"
	Public Const FJTest2_HardwareNr As String = "FTWAPC9BA"
	Public Const FJTest3_SerNr As String = "CS-2013-02"
	Public Const FJTest3_HardwareNr As String = "FTXMUHX7A"
	Public Const FJTest4_SerNr As String = "CS-2016-04"
	Public Const FJTest4_HardwareNr As String = "FTA3TKLA"


	Public Const Rimouski_SerNr As String = "CS-2009-27"
	Public Const Rimouski_HardwareNr As String = "FTSF9SC1"

	'Simulator doesn't have a S/N
	Public Const Simulator_SerNr As String = "SIM"
	''' <summary>
	''' The simulator uses the same value for its serial number and its hardware number. Either
	''' constant therefore yields the same string, and isKnownSolraVikHardwareNr("SIM") is True only
	''' if getCytoSettings("SIM") reports HardwareNr "SIM".
	''' </summary>
	Public Const Simulator_HardwareNr As String = "SIM"

	Public Const Caldenia_SerNr As String = "CS-2011-36"
	Public Const Caldenia_HardwareNr As String = "DPTNIOR4"

	Public Const Sorter_SerNr As String = "CS-2005-10"
	Public Const Sorter_HardwareNr As String = "FTE1JRQR"

	Public Const Mireto_GALROBEX_SerNr As String = "CS-2009-28"
	''' <summary>
	''' Because these are Const, their values are fixed at compile time. A changed or newly added
	''' machine takes effect only after a rebuild, and callers compiled against an old value keep
	''' that old value until they are rebuilt.
	''' </summary>
	Public Const Mireto_GALROBEX_HardwareNr As String = "EIAUVT"

	Public Const ALVOLIO_ALVILIX_SerNr As String = "CS-2010-35"
	Public Const ALVOLIO_ALVILIX_HardwareNr As String = "FTSF9TBA"

	Public Const MireTo_GALTETO_SerNr As String = "CS-2009-25"
	Public Const MireTo_GALTETO_HardwareNr As String = "FTDDKE1X"

	Public Const ZALBENIX_SerNr As String = "CS-2008-22"
	Public Const ZALBENIX_HardwareNr As String = "FTDXC4XG"

	Public Const ZENDENIX_SerNr As String = "CS-2007-15"
	Public Const ZENDENIX_HardwareNr As String = "FTDXC58W"

	Public Const URI_SerNr As String = "CS-2006-12"
	Public Const URI_HardwareNr As String = "FTCTT6Y3"

	Public Const IxroRio_SerNr As String = "CS-2010-32"
	Public Const IxroRio_HardwareNr As String = "FTUR089KA"

	Public Const MireTo_Xiamen_SerNr As String = "CS-2012-43"
	Public Const MireTo_Xiamen_HardwareNr As String = "FTVKW219A"

	Public Const UVMon_SerNr As String = "CS-2012-44"
	Public Const UVMon_HardwareNr As String = "FTVKW2GGA"

	Public Const TORTEZO_SerNr As String = "CS-2013-55"
	Public Const TORTEZO_HardwareNr As String = "FTWGYTHEA"

	Public Const Mellador_SerNr As String = "CS-2013-58"
	Public Const Mellador_HardwareNr As String = "FTWGYT78A"

	Public Const MireTo_Demo_SerNr As String = "CS-2008-19"
	Public Const MireTo_Demo_HardwareNr As String = "FTE1JRIY"

	Public Const MireTo_GARVILIO_SerNr As String = "CS-2013-53"
	Public Const MireTo_GARVILIO_HardwareNr As String = "FTVYBEEOA"

	Public Const Mireto_PELSAVIK_SerNr As String = "CS-2010-34"
	Public Const Mireto_PELSAVIK_HardwareNr As String = "DPTNINZ8"

	Public Const Welmelor_SerNr As String = "CS-2013-60"
	Public Const Welmelor_HardwareNr As String = "FTWGYSE8A"

	'New devices from June 2014
	Public Const Jalrevan_SerNr As String = "CS-2013-62"
	''' <summary>
	''' Like the earlier groups, this group is divided only by a comment. Its constants belong to
	''' the same module and namespace as every other pair.
	''' </summary>
	Public Const Jalrevan_HardwareNr As String = "FTXONZXSA"
	Public Const Jiangsu_SerNr As String = "CS-2014-64"
	Public Const Jiangsu_HardwareNr As String = "FTXONYL2A"
	Public Const Obrobex_SerNr As String = "CS-2014-65"
	Public Const Obrobex_HardwareNr As String = "FTXOO1QKA"

	Public Const BelteTra_SerNr As String = "CS-2014-63"
	Public Const BelteTra_HardwareNr As String = "FTWGYT0AA"

	Public Const ALTEREL_II_SerNr As String = "CS-2014-66"
	Public Const ALTEREL_II_HardwareNr As String = "FTXOO10HA"

	Public Const Tunesia_SerNr As String = "CS-2015-68"
	Public Const Tunesia_HardwareNr As String = "FTXOO0PGA"

	Public Const LORDETEC_II_SerNr As String = "CS-2015-70"
	Public Const LORDETEC_II_HardwareNr As String = "FTYHJHMAA"

	Public Const LORDETEC_I_SerNr As String = "CS-2015-69"
	Public Const LORDETEC_I_HardwareNr As String = "FTYHJHZOA"

	Public Const Geneva_SerNr As String = "CS-2015-71"
	Public Const Geneva_HardwareNr As String = "FTYHJIJAA"

	Public Const Guangxi_SerNr As String = "CS-2015-72"
	Public Const Guangxi_HardwareNr As String = "FTYHJIRKA"

	Public Const Forestry_SerNr As String = "CS-2015-73"
	Public Const Forestry_HardwareNr As String = "FTYHJJFMA"

	Public Const Jalretro_SerNr As String = "CS-2016-74"
	Public Const Jalretro_HardwareNr As String = "FTYHJJO7A"

	Public Const PRITAREX_SerNr As String = "CS-2016-75"
	''' <summary>
	''' This hardware number has eight characters, while its neighbours have nine. That is another
	''' reason to treat these values as opaque strings rather than parse them.
	''' </summary>
	Public Const PRITAREX_HardwareNr As String = "FTAYDZKA"

	Public Const CAEN_SerNr As String = "CS-2016-76"
	Public Const CAEN_HardwareNr As String = "FTLVX4EA"

	Public Const PRIDATO_SerNr As String = "CS-2016-77"
	Public Const PRIDATO_HardwareNr As String = "FTUH0R2A"

	Public Const Vienna_SerNr As String = "CS-2016-79"
	Public Const Vienna_HardwareNr As String = "FTTGCZ8A"

	Public Const ULCOII_SerNr As String = "CS-2016-78"
	Public Const ULCOII_HardwareNr As String = "FTTOG4GA"

	Public Const VelrolorI_SerNr As String = "CS-2016-80"
	Public Const VelrolorI_HardwareNr As String = "FT18TTPOA"

	Public Const VelrolorII_SerNr As String = "CS-2016-81"
	Public Const VelrolorII_HardwareNr As String = "FT1C18MJA"

	Public Const Nanjing_SerNr As String = "CS-2016-82"
	Public Const Nanjing_HardwareNr As String = "FT19RCCYA"

	Public Const PRIRIRA_SerNr As String = "CS-2017-83"
	Public Const PRIRIRA_HardwareNr As String = "FT1H6JNQA"

	Public Const TALMEVEL_SerNr As String = "CS-2017-84"
	Public Const TALMEVEL_HardwareNr As String = "FT1PX7SAA"

	Public Const GalteTra_SerNr As String = "CS-2017-85"
	Public Const GalteTra_HardwareNr As String = "FT1RK7JDA"

	Public Const CALVOLIX_SerNr As String = "CS-2017-86"
	Public Const CALVOLIX_HardwareNr As String = "FT1RMJCMA"

	Public Const MELROVIA_SerNr As String = "CS-2017-87"
	Public Const MELROVIA_HardwareNr As String = "FT1RE5MEA"

	Public Const ELNOREN_SerNr As String = "CS-2017-88"
	Public Const ELNOREN_HardwareNr As String = "FT2DVMYAA"

	Public Const FENLEFEN_SerNr As String = "CS-2017-89"
	Public Const FENLEFEN_HardwareNr As String = "FT2DVO2JA"

	Public Const BELTARIX_SerNr As String = "CS-2018-90"
	Public Const BELTARIX_HardwareNr As String = "FT2DVOXVA"

	''' <summary>
	''' When appending after this pair, each constant name must be unique across all partial
	''' declarations of Machines, or compilation fails. The compiler does not check that the values
	''' are unique, so a repeated serial or hardware number would compile silently.
	''' </summary>
	Public Const DaldavelMarkerMeer_SerNr As String = "CS-2019-91"
	Public Const DaldavelMarkerMeer_HardwareNr As String = "FT2YY3KEA"

#End Region

End Module

#End Region
End Namespace
