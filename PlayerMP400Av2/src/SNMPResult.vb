Public Enum SNMPErrorType
    snmp_no_error = 0
    snmp_non_existent_OID
    snmp_unimplemented
    snmp_communication_error
    snmp_other_error
    OK = snmp_no_error
End Enum

''' <summary>
''' The answer of one SNMP request: the value read (or a message) and its error type.
''' </summary>
Public Class SNMPResult
    Public resultMessage As String
    Public ErrorType As SNMPErrorType

    Public Sub New(ByVal msg As String, ByVal err As SNMPErrorType)
        resultMessage = msg
        ErrorType = err
    End Sub

    Public ReadOnly Property snmpError As Boolean
        Get
            Return ErrorType <> SNMPErrorType.snmp_no_error
        End Get
    End Property
End Class

''' <summary>
''' The answer of a walk: one "name: value" line per object found.
''' </summary>
Public Class SNMPWalkResult
    Inherits SNMPResult
    Public walkResults As List(Of String)

    Public Sub New(ByVal msg As String, ByVal results As List(Of String), ByVal err As SNMPErrorType)
        MyBase.New(msg, err)
        walkResults = results
    End Sub
End Class
