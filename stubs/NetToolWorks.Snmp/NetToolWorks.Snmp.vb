' Stands in for the NetToolWorks SNMP library: the SNMP v3 algorithm types SNMPCommander keeps in
' fields, and the MIB parser, which reads MIB files into the same tree as the Snmp library's
' RFC1157.Mgmt.
Namespace NetToolWorks.Snmp

    Public Enum SnmpAuthenticationAlgorithm
        None
        MD5
        SHA
    End Enum

    Public Enum SnmpPrivacyAlgorithm
        None
        DES
        AES
    End Enum

    Namespace Mib
        ''' <summary>An MIB tree (root "private") that grows with each file parsed.</summary>
        Public Class MibParser
            Inherits RFC1157.Mgmt

            Public Sub New()
                MyBase.New("private")
            End Sub

            ''' <summary>Throws if the file cannot be read.</summary>
            Public Sub ParseMibFile(ByVal path As String)
                Load(path)
            End Sub
        End Class
    End Namespace

End Namespace
