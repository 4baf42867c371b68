' Part of the stand-in for the two driver libraries: the simulated bench wiring that the
' switch unit closes and the multimeter reads through.
Namespace Agilent

    Friend Module Wiring

        ' the closed channels of the switch unit, shared by both instruments as the wiring is
        Friend ReadOnly ClosedChannels As New HashSet(Of String)

        ' split a channel list such as "3005,3025,3911, 3922" into its channels
        Friend Function Channels(channelList As String) As String()
            Return channelList.Split(","c).Select(Function(channel) channel.Trim()).ToArray()
        End Function

        ' there is no instrument I/O here, so only a simulated session can start
        Friend Sub RequireSimulate(optionString As String)
            If Not Channels(optionString).Contains("Simulate=true", StringComparer.OrdinalIgnoreCase) Then
                Throw New InvalidOperationException("This stand-in driver has no instrument I/O: its options must hold Simulate=true")
            End If
        End Sub

    End Module

End Namespace
