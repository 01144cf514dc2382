' Provides state shared across the whole program. CONFIG holds the loaded licence configuration
' object. PhysicalAddress finds a MAC address, which can be stored in a licence configuration's
' PcMac property. It lists the network interfaces, sorts them by name and prefers one named
' exactly "Wi-Fi" or "Ethernet". If neither is found, it takes the first Ethernet or Wireless80211
' interface. The value is worked out again on every read.
Imports System.Net.NetworkInformation
Imports LicenseCore.EntityObjects

Public Module [GLOBAL]
    Public Property CONFIG As CLS_LicenseConfig_Info

    Public ReadOnly Property PhysicalAddress As String
        Get
            Dim netArr As NetworkInterface() = NetworkInterface.GetAllNetworkInterfaces()

            If netArr IsNot Nothing AndAlso netArr.Length > 0 Then
                ' The interfaces are sorted by name so the choice is repeatable. When both names
                ' exist, "Ethernet" sorts before "Wi-Fi" and is chosen.
                Dim netArrOrd As NetworkInterface() = netArr.OrderBy(Function(x) x.Name).ToArray()

                Dim nets = netArrOrd.Where(Function(x) x.Name.Equals("Wi-Fi", StringComparison.OrdinalIgnoreCase) OrElse x.Name.Equals("Ethernet", StringComparison.OrdinalIgnoreCase)).ToArray()
                If nets IsNot Nothing AndAlso nets.Length > 0 Then
                    Dim mac As System.Net.NetworkInformation.PhysicalAddress = nets(0).GetPhysicalAddress()
                    If mac IsNot Nothing Then
                        ' PhysicalAddress.ToString gives the bytes as hex digits with no
                        ' separators.
                        Return mac.ToString()
                    End If
                End If

                ' If no interface has one of those names, or that interface returns no address,
                ' the code falls back to the first Ethernet or Wi-Fi interface by type, in name
                ' order.
                Dim nets2 = netArrOrd.Where(Function(x) x.NetworkInterfaceType = NetworkInterfaceType.Ethernet OrElse x.NetworkInterfaceType = NetworkInterfaceType.Wireless80211).ToArray()
                If nets2 IsNot Nothing AndAlso nets2.Length > 0 Then
                    Dim mac As System.Net.NetworkInformation.PhysicalAddress = nets2(0).GetPhysicalAddress()
                    If mac IsNot Nothing Then
                        Return mac.ToString()
                    End If
                End If
            End If

            ' If no interface matches either test, the result is an empty string, not Nothing.
            Return String.Empty
        End Get
    End Property
End Module
