' Stand-in for one member of Visual Basic's run-time library, My.Computer.Network.IsAvailable:
' Mono answers True whatever the interfaces. This one answers True when an interface other than
' loopback is up. Compiled into the Updater, whose My.Computer it joins.
Imports System.Net.NetworkInformation

Namespace My

    Partial Friend Class MyComputer
        Private ReadOnly m_Network As New Network

        Public Shadows ReadOnly Property Network As Network
            Get
                Return m_Network
            End Get
        End Property
    End Class

    Friend Class Network
        Inherits Microsoft.VisualBasic.Devices.Network

        Public Shadows ReadOnly Property IsAvailable As Boolean
            Get
                For Each nic As NetworkInterface In NetworkInterface.GetAllNetworkInterfaces()
                    If nic.OperationalStatus = OperationalStatus.Up AndAlso nic.NetworkInterfaceType <> NetworkInterfaceType.Loopback Then Return True
                Next
                Return False
            End Get
        End Property
    End Class

End Namespace
