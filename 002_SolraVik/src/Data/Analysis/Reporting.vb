' Builds three plain-text reports as fixed-width tables: one row per set in a workspace, and two
' name/value listings for a data file. The info and settings reports find properties by reflection
' and keep only those whose names appear in the two shared whitelists, so adding a property name
' to a list is enough to report it. Column widths come from composite format alignment, so a value
' wider than its column is not cut off and pushes the later columns to the right.
Imports System.Text

Namespace Data.Analysis
    Public Class Reporting
        ''' <summary>
        ''' Names are matched exactly and case-sensitively against the reflected property names; a
        ''' listed name with no matching property simply produces no row.
        ''' </summary>
        Private Shared InterestingInfoList As List(Of String) = {"ActualMeasureTime", "MeasurementStart"}.ToList
        Private Shared InterestingSettingsList As List(Of String) = {"BlockSize", "IIFCheck", "SamplePompSpeed", "TriggerChannel", "UserRemarks"}.ToList

        Public Shared Function getTextReportSets(workspace As Workspace) As String
            Dim sb As New StringBuilder

            sb.AppendLine(String.Format("{0,-30}{1,25}{2,25}", "Name", "Number of particles", "Concentration (p/μL)"))

            For Each Set_ As CytoSet In workspace.Sets
                ' The name is left-aligned in 30 characters, and the count and concentration are
                ' right-aligned in 25; e3 gives three decimals in exponent form, so 1234.6 becomes
                ' 1.235e+003.
                sb.AppendLine(String.Format("{0,-30}{1,25:d}{2,25:e3}",
                                            Set_.Name,
                                            Set_.ParticleIDs.Count,
                                            Set_.Concentration(ConcentrationModeEnum.Automatic)))
            Next

            Return sb.ToString
        End Function

        Public Shared Function getTextReportInfo(datafile As DataFileWrapper) As String
            Dim sb As New StringBuilder

            Dim Info As Data.MeasurementInfo = datafile.MeasurementInfo

            sb.AppendLine(String.Format("{0,-30}{1,-25}", "Name", "Value"))
            sb.AppendLine(String.Format("{0,-30}{1,-25}", "Filename", datafile.MeasurementSettings.SaveTextbox))

            Dim propertyInfos As System.Reflection.PropertyInfo() = Info.GetType().GetProperties()
            For Each propertyInfo As System.Reflection.PropertyInfo In propertyInfos
                If InterestingInfoList.Contains(propertyInfo.Name) Then
                    ' Rows follow the order that GetProperties returns, not the whitelist order;
                    ' passing Nothing to GetValue reads a non-indexed property.
                    sb.AppendLine(String.Format("{0,-30}{1,-25}", propertyInfo.Name, propertyInfo.GetValue(Info, Nothing)))
                End If
            Next propertyInfo

            sb.AppendLine(String.Format("{0,-30}{1,-13:e3} p/μL", "Average concentration", datafile.Concentration(ConcentrationModeEnum.Automatic)))
            sb.AppendLine(String.Format("{0,-30}{1,-13:e3} p/μL", "Average preconcentration", datafile.Concentration(ConcentrationModeEnum.Pre_measurement_PIC)))

            Return sb.ToString
        End Function

        Public Shared Function getTextReportSettings(datafile As DataFileWrapper) As String
            Dim sb As New StringBuilder

            Dim sett As SolraVik.MeasurementSettings.Measurement = datafile.MeasurementSettings

            sb.AppendLine(String.Format("{0,-30}{1,-25}", "Name", "Value"))

            Dim propertyInfos As System.Reflection.PropertyInfo() = sett.GetType().GetProperties()
            For Each propertyInfo As System.Reflection.PropertyInfo In propertyInfos
                If InterestingSettingsList.Contains(propertyInfo.Name) Then
                    sb.AppendLine(String.Format("{0,-30}{1,-25}", propertyInfo.Name, propertyInfo.GetValue(sett, Nothing)))
                End If
            Next propertyInfo

            Return sb.ToString
        End Function


    End Class
End Namespace
