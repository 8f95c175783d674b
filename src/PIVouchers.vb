Imports IBSPI

''' <summary>
''' The plug-in class that the host loads: a tendered option whose control redeems BCRS vouchers.
''' </summary>
Public Class PIVouchers : Implements ITenderedOption

    Public Event SettingAction(sender As Object, e As PluginSettingsEventArgs) Implements ITenderedOption.SettingAction

    Public Function CreateControl() As ITenderedOptionControl Implements ITenderedOption.CreateControl
        Return New ucBCRSVouchers With {.TenderedOption = Me}
    End Function

    ''' <summary>
    ''' Hands the setting action to the host, which answers it in e (for a Load, in SettingValue).
    ''' </summary>
    Public Sub RaiseSettingAction(e As PluginSettingsEventArgs)
        RaiseEvent SettingAction(Me, e)
    End Sub

End Class
