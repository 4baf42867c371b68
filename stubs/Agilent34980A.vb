' Stand-in for the 34980A IVI-COM driver and the switch unit behind it: closing and
' opening channels changes the simulated bench wiring (see Wiring.vb and README.md).
Namespace Agilent.Agilent34980A.Interop

    Public Interface IAgilent34980A2
        ReadOnly Property Route As Agilent34980ARoute
        Sub Initialize(resourceName As String, idQuery As Boolean, reset As Boolean, optionString As String)
        Sub Close()
    End Interface

    Public Class Agilent34980AClass
        Implements IAgilent34980A2

        Public ReadOnly Property Route As New Agilent34980ARoute Implements IAgilent34980A2.Route

        Public Sub Initialize(resourceName As String, idQuery As Boolean, reset As Boolean, optionString As String) Implements IAgilent34980A2.Initialize
            RequireSimulate(optionString)
        End Sub

        ' the relays keep their state when the session ends
        Public Sub Close() Implements IAgilent34980A2.Close
        End Sub

    End Class

    Public Class Agilent34980ARoute

        Public Sub Close(channelList As String)
            ClosedChannels.UnionWith(Channels(channelList))
        End Sub

        Public Sub Open(channelList As String)
            ClosedChannels.ExceptWith(Channels(channelList))
        End Sub

    End Class

End Namespace
