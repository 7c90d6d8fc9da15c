' Stand-in for the host's SQL Server database (TDS server for the KinderConnect program's calls); not the real product.
Imports System.IO
Imports System.Threading

''' <summary>
''' The tables, kept in a DataSet that is read from the data file (XML with inline schema) at start
''' and written back (temp file, then rename) after every committed change. One connection at a time
''' may write or hold a transaction; other writers wait for it. A transaction keeps a copy of the data
''' as it was at BEGIN: rollback puts that copy back, and other connections read it meanwhile.
''' </summary>
Friend NotInheritable Class Store
    Private Shared ReadOnly Sync As New Object()
    Private Shared _path As String
    Private Shared _data As DataSet
    Private Shared _committed As DataSet       ' the data as of BEGIN, while a transaction is open
    Private Shared _owner As Session           ' the connection whose transaction is open
    Private Const LockWaitMs As Integer = 30000
    Private Const Header As String = "Stand-in for the host's SQL Server database (data of the TDS server for the KinderConnect program's calls); not the real product. Tables with inline schema, read by DataSet.ReadXml."

    Public Shared ReadOnly Tables As String()() = {
        New String() {"ExtendedProperty", "Name", "Value"},
        New String() {"G_ZalnevelUser", "ZalneVelUserID", "UserName", "Title", "Identifier", "UserGroupTID", "IsActive", "FirstName", "MiddleInit", "LastName"},
        New String() {"G_UserSchoolAccess", "ZalneVelUserID", "SchoolID"},
        New String() {"G_Region", "RegionID", "RegionCode", "RegionName", "SortOrder"},
        New String() {"G_School", "SchoolID", "SchoolCode", "SchoolName", "RegionID", "SortOrder", "Address1", "Address2", "City", "Region", "PostalCode", "AreaCode1", "PhoneNumber1", "AreaCode2", "PhoneNumber2", "AreaCodeFax", "FaxNumber"},
        New String() {"G_UserDefinedField", "UserDefinedFieldID", "Description", "TargetType", "FieldType", "SortOrder", "ToolTip", "Active"},
        New String() {"G_Child", "PersonID", "FirstName", "Middle", "LastName", "DOB", "SchoolID"},
        New String() {"G_UserDefinedData", "UserDefinedDataID", "UserDefinedFieldID", "TargetID", "DecValue"},
        New String() {"AR_TimeCard", "TimeCardID", "PersonID", "SchoolID", "PunchInDate", "PunchInMinute", "PunchOutDate", "PunchOutMinute", "ModifiedCount"},
        New String() {"G_ExtrasData", "ExtraDataID", "ExtraID", "RecordType", "SchoolID", "KeyValue", "Data1", "Data2"},
        New String() {"G_EventLog", "EventLogID", "Severity", "EventType", "Component", "EventDate", "ZalnevelUserID", "Computer", "EventMessage", "SchoolID"}}

    Public Shared Sub Load(path As String)
        Dim ds As New DataSet()
        ds.ReadXml(path, XmlReadMode.ReadSchema)
        For Each spec As String() In Tables
            If Not ds.Tables.Contains(spec(0)) Then Throw New InvalidDataException("table " & spec(0) & " is missing")
            For Each column As String In spec.Skip(1)
                If Not ds.Tables(spec(0)).Columns.Contains(column) Then Throw New InvalidDataException("column " & spec(0) & "." & column & " is missing")
            Next
        Next
        _path = IO.Path.GetFullPath(path)
        _data = ds
    End Sub

    Private Shared Sub Save()
        Dim temp As String = _path & ".tmp"
        Using w As Xml.XmlWriter = Xml.XmlWriter.Create(temp, New Xml.XmlWriterSettings With {.Indent = True, .Encoding = New Text.UTF8Encoding(False)})
            w.WriteStartDocument()
            w.WriteComment(" " & Header & " ")
            _data.WriteXml(w, XmlWriteMode.WriteSchema)
            w.WriteEndDocument()
        End Using
        If File.Exists(_path) Then File.Replace(temp, _path, Nothing) Else File.Move(temp, _path)
    End Sub

    ''' <summary>Runs a read on the data this connection may see.</summary>
    Public Shared Function Read(Of T)(s As Session, f As Func(Of DataSet, T)) As T
        SyncLock Sync
            Return f(If(_owner Is Nothing OrElse _owner Is s, _data, _committed))
        End SyncLock
    End Function

    ''' <summary>Runs a change; outside a transaction it is committed (saved) at once.</summary>
    Public Shared Function Write(Of T)(s As Session, f As Func(Of DataSet, T)) As T
        SyncLock Sync
            WaitTurn(s)
            Dim result As T = f(_data)
            If _owner Is Nothing Then Save()
            Return result
        End SyncLock
    End Function

    Private Shared Sub WaitTurn(s As Session)
        Dim deadline As Date = Date.UtcNow.AddMilliseconds(LockWaitMs)
        While _owner IsNot Nothing AndAlso _owner IsNot s
            Dim left As Integer = CInt((deadline - Date.UtcNow).TotalMilliseconds)
            If left <= 0 Then Throw New SqlFault(1222, "Lock request time out period exceeded.")
            Monitor.Wait(Sync, left)
        End While
    End Sub

    Public Shared Sub BeginTransaction(s As Session)
        SyncLock Sync
            If _owner Is s Then Throw New SqlFault(3902, "A transaction is already open on this connection; nested transactions are not supported here.")
            WaitTurn(s)
            _committed = _data.Copy()
            _owner = s
        End SyncLock
    End Sub

    Public Shared Sub Finish(s As Session, commit As Boolean)
        SyncLock Sync
            If _owner IsNot s Then
                Throw New SqlFault(If(commit, 3902, 3903), "The " & If(commit, "COMMIT", "ROLLBACK") & " TRANSACTION request has no corresponding BEGIN TRANSACTION.")
            End If
            Try
                If commit Then Save() Else _data = _committed
            Finally
                _owner = Nothing
                _committed = Nothing
                Monitor.PulseAll(Sync)
            End Try
        End SyncLock
    End Sub

    ''' <summary>Rolls back this connection's transaction, if it has one (reset or disconnect).</summary>
    Public Shared Sub Abandon(s As Session)
        SyncLock Sync
            If _owner Is s Then Finish(s, commit:=False)
        End SyncLock
    End Sub
End Class
