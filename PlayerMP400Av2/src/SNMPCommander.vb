' Wraps an SNMP manager library behind ISNMPCommander so callers can get, set and walk values by
' symbolic or dotted OID names, and look those names up. LoadMIBDirectory must succeed first: it
' builds the MIB manager that the get, set, walk, look-up and auto-complete calls use to turn
' names into numeric OIDs. Each network operation opens its own session from the host, port and
' community arguments and the current receive and send timeouts. It retries failures up to
' MaxRetries extra times, closes the session and reports the outcome as text plus an
' SNMPErrorType. The version, community and v3 settings are kept as fields set through the
' SetSNMPV* methods and properties.
Imports SNMPLib


Public Class SNMPCommander
    Implements ISNMPCommander

    Dim m_MIBDirectory As String
    ''' <summary>
    ''' Nothing until LoadMIBDirectory runs; while it is Nothing, mib.OID throws inside the callers'
    ''' Try blocks, so SNMPGet, SNMPSet, SNMPWalk and LookUp return a non-existent OID result
    ''' instead of failing.
    ''' </summary>
    Dim mib As RFC1157.Mgmt
    ''' <summary>
    ''' Timeouts in milliseconds, passed to each new ManagerSession as its last two arguments,
    ''' receive first and then send.
    ''' </summary>
    Dim m_send_timeout_ms As Integer = 5000
    Dim m_receive_timeout_ms As Integer = 5000
    Dim m_authMethod As NetToolWorks.Snmp.SnmpAuthenticationAlgorithm = Nothing
    Dim m_encrMethod As NetToolWorks.Snmp.SnmpPrivacyAlgorithm = Nothing
    Dim m_v3UserName As String = "tnet300"
    Dim m_v3AuthPWD As String = "<snmp-v3-auth-password>"
    Dim m_v3PrivPWD As String = ""
    Dim m_v3ContextName As String = ""
    Dim m_snmp_version As Integer = 3
    Dim m_snmp_community As String = "public"
    Dim m_bV3Authentication As Boolean = True
    Dim m_bV3Privacy As Boolean = False
    Dim m_MIBParser As NetToolWorks.Snmp.Mib.MibParser


    ''' <summary>
    ''' Number of extra attempts after the first; 0 means a single try.
    ''' </summary>
    Private m_MaxRetries As Integer = 0

    Public Property Community() As String Implements ISNMPCommander.Community
        Get
            Return m_snmp_community
        End Get
        Set(ByVal value As String)
            m_snmp_community = value
        End Set
    End Property

    Public Property MaxRetries() As Integer Implements ISNMPCommander.MaxRetries
        Get
            Return m_MaxRetries
        End Get
        Set(ByVal value As Integer)
            m_MaxRetries = value
        End Set
    End Property

    Public ReadOnly Property Information() As String Implements ISNMPCommander.Information
        Get
            Return "SNMP Standard Library Snmp.dll, SNMP Version 2c"
        End Get
    End Property

    ''' <summary>
    ''' Records version 1 and the community in fields; the get, set and walk methods here take their
    ''' community as an argument.
    ''' </summary>
    Public Sub SetSNMPV1(ByVal community As String) Implements ISNMPCommander.SetSNMPV1
        m_snmp_version = 1
        m_snmp_community = community

    End Sub

    Public Sub SetSNMPV2C(ByVal community As String) Implements ISNMPCommander.SetSNMPV2C
        m_snmp_version = 2
        m_snmp_community = community

    End Sub

    ''' <summary>
    ''' Storing the credentials also turns authentication on and privacy off; the one-argument
    ''' overload below keeps the stored password but turns authentication off.
    ''' </summary>
    Public Sub SetSNMPV3(ByVal UserName As String, ByVal AuthPassWord As String) Implements ISNMPCommander.SetSNMPV3

        m_snmp_version = 3
        m_v3UserName = UserName
        m_v3AuthPWD = AuthPassWord
        m_bV3Authentication = True
        m_bV3Privacy = False

    End Sub

    Public Sub SetSNMPV3(ByVal UserName As String) Implements ISNMPCommander.SetSNMPV3
        m_snmp_version = 3
        m_v3UserName = UserName
        m_bV3Authentication = False
        m_bV3Privacy = False

    End Sub
    Public Sub New()
        m_MIBParser = New NetToolWorks.Snmp.Mib.MibParser

    End Sub
    Public Property SendTimeOut() As Integer Implements ISNMPCommander.SendTimeOut
        Get
            Return m_send_timeout_ms
        End Get
        Set(ByVal value As Integer)
            m_send_timeout_ms = value
        End Set
    End Property
    Public Property ReceiveTimeOut() As Integer Implements ISNMPCommander.ReceiveTimeOut
        Get
            Return m_receive_timeout_ms
        End Get
        Set(ByVal value As Integer)
            m_receive_timeout_ms = value
        End Set
    End Property
    Public ReadOnly Property MIBDirectory() As String Implements ISNMPCommander.MIBDirectory
        Get
            Return m_MIBDirectory
        End Get
    End Property
    Public ReadOnly Property MIBManager() As RFC1157.Mgmt Implements ISNMPCommander.MIBManager
        Get
            Return mib

        End Get
    End Property
    Public Property v3UserName() As String Implements ISNMPCommander.v3UserName
        Get
            Return m_v3UserName
        End Get
        Set(ByVal value As String)
            m_v3UserName = value
        End Set
    End Property
    Public Property v3AuthPWD() As String Implements ISNMPCommander.v3AuthPWD
        Get
            Return m_v3AuthPWD
        End Get
        Set(ByVal value As String)
            m_v3AuthPWD = value
        End Set
    End Property
    Public Property v3PrivPWD() As String Implements ISNMPCommander.v3PrivPWD
        Get
            Return m_v3PrivPWD
        End Get
        Set(ByVal value As String)
            m_v3PrivPWD = value
        End Set
    End Property

    Public Property v3ContextName() As String Implements ISNMPCommander.v3ContextName
        Get
            Return m_v3ContextName
        End Get
        Set(ByVal value As String)
            m_v3ContextName = value
        End Set
    End Property

    ''' <summary>
    ''' Reads the same directory twice: first the RFC1157 manager loads the *.txt files, then
    ''' MibParser parses each top-level *.txt file again. Any exception in either pass returns
    ''' False; mib has already been replaced by then, but MIBDirectory is only updated once every
    ''' file has parsed.
    ''' </summary>
    Public Function LoadMIBDirectory(ByVal dir As String) As Boolean Implements ISNMPCommander.LoadMIBDirectory
        Try
            mib = New RFC1157.Mgmt(dir, "*.txt", "private")
        Catch
            Return False
        End Try
        Dim di As New System.IO.DirectoryInfo(dir)
        Dim rgFiles() As System.IO.FileInfo

        Try
            rgFiles = di.GetFiles("*.txt", System.IO.SearchOption.TopDirectoryOnly)
        Catch
            Return False
        End Try
        Dim fi As System.IO.FileInfo

        ' One unparsable file ends the loop, so the files after it in the list are not parsed.
        For Each fi In rgFiles
            Try
                m_MIBParser.ParseMibFile(fi.FullName)
            Catch ex As Exception
                Return False
            End Try
        Next

        m_MIBDirectory = dir
        Return True
    End Function




    ''' <summary>
    ''' Resolves the OID through mib, creates a session and an item, and reading Item.Value performs
    ''' the request; every exception from that read counts as one failed attempt.
    ''' </summary>
    Public Function SNMPGet(ByVal OID As String, ByVal Host As String, ByVal Port As Integer, ByVal Community As String) As SNMPResult Implements ISNMPCommander.SNMPGet
        Dim snmp_error As SNMPErrorType = SNMPErrorType.snmp_no_error
        Dim CheckResult As Boolean = True
        Dim strResult As String
        Dim Item As Snmp.ManagerItem
        Dim Session As Snmp.ManagerSession
        ' An empty OID returns before any session is created; a name the MIB cannot resolve gives
        ' the same result through the Catch below.
        If OID.Length = 0 Then
            Return New SNMPResult("Non-Existent OID!", SNMPErrorType.snmp_non_existent_OID)
        End If
        Dim vOID() As UInteger
        Try
            vOID = mib.OID(OID)
        Catch
            Return New SNMPResult("Non-Existent OID!", SNMPErrorType.snmp_non_existent_OID)
        End Try
        'Create an SNMP Session
        Session = New Snmp.ManagerSession(Host, Community, Port, ReceiveTimeOut, SendTimeOut)
        'Create a Manager Item, based upon the Session and the Item
        Item = New Snmp.ManagerItem(Session, vOID)
        ' Retries counts attempts, not retries: with MaxRetries at 2 it starts at 3, so the third
        ' exception ends the loop with a communication error.
        Dim Retries As Integer = m_MaxRetries + 1
        While (True)
            Try
                ' Retrieve the item's value
                strResult = Item.Value.ToString
                ' A reply whose text contains " unimplemented" counts as a completed exchange that
                ' yields snmp_unimplemented; it is not retried and the reply text is returned.
                If strResult.Contains(" unimplemented") Then
                    snmp_error = SNMPErrorType.snmp_unimplemented
                    CheckResult = False
                End If
                Exit While
            Catch ex As Exception
                Retries -= 1
                If (Retries = 0) Then
                    strResult = "SNMP Communication Error!"
                    snmp_error = SNMPErrorType.snmp_communication_error
                    CheckResult = False
                    Exit While
                End If


            End Try

        End While

        ' Clean up by closing the session
        Session.Close()
        ' strResult holds the value text on success, the reply text when unimplemented, or the
        ' communication error message.
        Return New SNMPResult(strResult, snmp_error)

    End Function

    ''' <summary>
    ''' Value arrives as text and is converted by Type: IntegerValue needs Integer.TryParse to
    ''' succeed, StringValue always sends a string, and any other Type sends an integer when the
    ''' text parses, so "42" goes as an integer while "4.2" or "abc" goes as a string.
    ''' </summary>
    Public Function SNMPSet(ByVal OID As String, ByVal Host As String, ByVal Port As Integer, ByVal Community As String, ByVal Value As String, ByVal Type As ISNMPCommander.Type) As SNMPResult Implements ISNMPCommander.SNMPSet
        Dim snmp_error As SNMPErrorType
        Dim num As Integer = 0
        If OID.Length = 0 Then
            Return New SNMPResult("Non-Existent OID!", SNMPErrorType.snmp_non_existent_OID)
        End If
        Dim vOID() As UInteger
        Try
            vOID = mib.OID(OID)
        Catch
            Return New SNMPResult("Non-Existent OID!", SNMPErrorType.snmp_non_existent_OID)
        End Try
        Dim CheckResult As Boolean = True
        Dim Universal_var As X690.Universal = Nothing
        'Create an SNMP Session
        Dim Session As New Snmp.ManagerSession(Host, Community, Port, ReceiveTimeOut, SendTimeOut)
        'Create a Manager Item, based upon the Session and the Item
        Dim Item As New Snmp.ManagerItem(Session, vOID)
        Dim sresult As String = "Success"
        Dim Retries As Integer = m_MaxRetries + 1
        While (True)
            Try

                ' The conversion sits inside the retry loop, but a non-integer value for
                ' IntegerValue leaves at once, without using a retry or touching the network.
                If Type = ISNMPCommander.Type.IntegerValue Then
                    If Integer.TryParse(Value, num) Then
                        Universal_var = New X690.Universal(num)

                    Else
                        sresult = "Value is non-integer"
                        CheckResult = False
                        snmp_error = SNMPErrorType.snmp_other_error
                        Exit While
                    End If
                ElseIf Type = ISNMPCommander.Type.StringValue Then
                    Universal_var = New X690.Universal(Value)
                Else
                    If Integer.TryParse(Value, num) Then
                        Universal_var = New X690.Universal(num)

                    Else
                        Universal_var = New X690.Universal(Value)
                    End If
                End If
                ' Assigning Item.Value performs the write; an exception here, or from building the
                ' Universal, uses up one attempt.
                Item.Value = Universal_var
                Exit While
            Catch ex As Exception
                Retries -= 1
                If (Retries = 0) Then
                    sresult = "SNMP Communication Error!"
                    snmp_error = SNMPErrorType.snmp_communication_error
                    CheckResult = False
                    Exit While
                End If


            End Try

        End While

        ' Clean up by closing the session
        Session.Close()
        Return New SNMPResult(sresult, snmp_error)

    End Function
    ''' <summary>
    ''' Walks every item under the OID and returns "name: value" lines. The error code is
    ''' snmp_no_error even when the subtree is empty; in that case the message is "SubTree is empty"
    ''' and the list is empty.
    ''' </summary>
    Public Function SNMPWalk(ByVal OID As String, ByVal Host As String, ByVal Port As Integer, ByVal Community As String) As SNMPWalkResult Implements ISNMPCommander.SNMPWalk
        Dim Session As Snmp.ManagerSession
        Dim vOID() As UInteger
        Dim sErrorResult As String
        Dim vResults As New List(Of String)
        sErrorResult = ""
        Dim ResultCheck As Boolean = True
        Try
            vOID = mib.OID(OID)
        Catch
            Return New SNMPWalkResult("Non-Existent OID!", New List(Of String), SNMPErrorType.snmp_non_existent_OID)
        End Try

        ' Setup required variables, initialize those needs initialization

        ' Create a Session from a Host and a Community

        Session = New Snmp.ManagerSession(Host, Community, Port, ReceiveTimeOut, SendTimeOut)
        ResultCheck = True
        ' Try something...
        Dim SubTree As Snmp.ManagerSubTree
        Try
            'Create a Manager SubTree, based upon the Session and the SubTree
            SubTree = New Snmp.ManagerSubTree(Session, vOID)
            ' If the Length of the subtree is zero then Walk was unsuccessful

            If SubTree.Length = 0 Then
                ' The jump to subtree_is_empty skips the loop but still reaches Session.Close.
                sErrorResult = "SubTree is empty"
                ResultCheck = True
                GoTo subtree_is_empty

            End If
            Dim sItem As String
            sItem = ""
            'Walk the SubTree
            For Each Item As Snmp.ManagerItem In SubTree
                ' before adding the item try to look it up
                sItem = ""
                ' If the MIB has no name for an item, the numeric OID is built instead, each part
                ' prefixed by a dot, so {1,3,6,1} becomes ".1.3.6.1".
                Try
                    sItem = mib.Lookup(Item.Oid)
                Catch
                    ' OID look-up failed, show oids in numeric form
                    Dim u As Integer
                    For u = 0 To Item.Oid.Length - 1
                        sItem &= "." & Item.Oid(u).ToString
                    Next
                End Try

                vResults.Add(sItem & ": " & Item.Value.ToString)
            Next
        Catch ex As Exception
            ' Any exception during the walk discards the lines gathered so far and returns an
            ' empty list with the message.
            Session.Close()
            Return New SNMPWalkResult("SNMP Walk Error! " + ex.Message, New List(Of String), SNMPErrorType.snmp_communication_error)
        End Try
        ' Close the Session.
subtree_is_empty:
        Session.Close()

        Return New SNMPWalkResult(sErrorResult, vResults, SNMPErrorType.snmp_no_error)

    End Function
    ''' <summary>
    ''' Resolves the name to numbers and back to the MIB's name form without network access. The
    ''' outer Catch reports names mib.OID cannot resolve, and the inner one reports failures of the
    ''' reverse lookup.
    ''' </summary>
    Public Function LookUp(ByVal OID As String) As SNMPResult Implements ISNMPCommander.LookUp
        Dim vOID() As UInteger
        Dim Result As String = ""

        Dim CheckResult As Boolean = True
        Dim snmp_error As SNMPErrorType = SNMPErrorType.snmp_no_error

        If OID.Length = 0 Then
            Return New SNMPResult("Non-Existent OID!", SNMPErrorType.snmp_non_existent_OID)
        End If
        Try
            vOID = mib.OID(OID)
            Try
                Result = mib.Lookup(vOID)
            Catch ex As Exception
                CheckResult = False
                Result = "Look Up Error! " & ex.Message
                snmp_error = SNMPErrorType.snmp_other_error
            End Try
        Catch
            CheckResult = False
            Result = "Non-Existent OID!"
            snmp_error = SNMPErrorType.snmp_non_existent_OID
        End Try

        Return New SNMPResult(Result, snmp_error)
    End Function

   
    ''' <summary>
    ''' Always returns an empty string, typed as Object.
    ''' </summary>
    Public Function GetLocalIP() As Object Implements ISNMPCommander.GetLocalIP
        Return ""
    End Function

    ''' <summary>
    ''' Needs a loaded MIB, because MIBManager is read directly with no Try; lists every MIB path
    ''' containing the fixed top name.
    ''' </summary>
    Public Function GetAutoCompleteSource() As System.Collections.Generic.List(Of String) Implements ISNMPCommander.GetAutoCompleteSource
        Return GetMIBStrings("enterprises.nordalia", MIBManager)

    End Function
    ''' <summary>
    ''' Starts the recursion at the manager's root definition with an empty stack of name pieces and
    ''' collects the matches into complete.
    ''' </summary>
    Friend Shared Function GetMIBStrings(ByVal Top As String, ByVal mg As RFC1157.Mgmt) As List(Of String)
        Dim st As New List(Of String)
        Dim complete As New List(Of String)

        MIB1(st, mg.def, complete, Top, False)
        Return complete


        End Function
    ''' <summary>
    ''' Depth-first walk in which pieces is a stack of the parent names on the path to df. Each call
    ''' pushes df.parentname, joins the stack with dots and appends df.name, records the path if it
    ''' contains Top, recurses into each child in df.names and pops its own entry. For pieces ["a"],
    ''' parentname "b", name "c" and Top "b.c", target is "a.b.c" and "b.c" is added.
    ''' </summary>
    Private Shared Sub MIB1(ByRef pieces As List(Of String), ByVal df As RFC1157.Def, ByRef complete As List(Of String), ByVal Top As String, ByRef SaveIt As Boolean)
        Dim bSaveIt As Boolean = False
        Dim target As String = ""
        Dim de As DictionaryEntry
        pieces.Add(df.parentname)
        For Each s As String In pieces
            target = target & s & "."
        Next
        target = target & df.name

        If target.Contains(Top) Then
            ' Only the part from the first occurrence of Top onward is kept, so the path above Top
            ' is dropped.
            complete.Add(target.Substring(target.IndexOf(Top)))

        End If
        ' add any child definitions
        For Each de In df.names
            MIB1(pieces, CType(de.Value, RFC1157.Def), complete, Top, SaveIt)
        Next
        ' Popping restores the stack so sibling definitions do not inherit this node's parent
        ' name.
        pieces.RemoveAt(pieces.Count - 1)

    End Sub
    Public Class WalkResults

    End Class
End Class
