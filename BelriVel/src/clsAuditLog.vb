''' <summary>
''' Writes audit records to a database, driven by per-type configuration. Setting Type checks
''' whether the audit type is active and loads its configured key names into Keys. Callers pass key
''' values as a "name=value|name=value" string, and only configured names receive a value.
''' AuditLog_AddRecord then inserts the AuditLog row, reads back its new ID, inserts one AuditLogKey
''' row per configured key and clears the values. Type must be set before AuditLog_AddRecord is
''' called, because Keys stays Nothing until Keys_Get runs.
''' </summary>
Public Class clsAuditLog
    Private tType As String
    Private tActive As Boolean
    Private _cCN As clsCN
    ''' <summary>
    ''' Holds clsKey objects keyed by name; it persists across calls while Type stays the same.
    ''' </summary>
    Private Keys As Collection

    Private Class clsKey
        Public Name As String
        Public Value As String
    End Class

    Public Property Type() As String
        Set(ByVal value As String)
            ' The lookups run only when the type changes, so repeated calls with one type reuse
            ' Active and Keys without querying again.
            If value <> Type Then
                'New Type - Set Active & Get Keys
                'Active
                tActive = IsAuditTypeActive(value)
                'Keys
                Keys_Get(value)
            End If
            tType = value
        End Set
        Get
            Return tType
        End Get
    End Property

    Public ReadOnly Property Active() As Boolean
        Get
            Return tActive
        End Get
    End Property

    Public Sub New(ByVal pCNConnectionString As String)
        _cCN = New clsCN(pCNConnectionString)
    End Sub

    Public Sub AuditLog_AddWithKeys(pType As String, pKeys As String, Optional pBefore As String = "", Optional pAfter As String = "", Optional pUser As String = "", Optional pAction As String = "")
        Dim K As String()
        Dim KVP(1) As String
        Dim K1 As Integer

        ' Setting the property loads the active flag and key list before the keys are parsed.
        Type = pType

        If Active Then

            ' For example, "Id=5|Code=A" sets Id to 5 and Code to A; a segment without "=" is
            ' skipped, and "a=b=c" sets a to b.
            K = Split(pKeys, "|")
            For K1 = 0 To UBound(K)
                If InStr(K(K1), "=") <> 0 Then
                    KVP = Split(K(K1), "=")
                    KeyValue_Add(KVP(0), KVP(1))
                End If
            Next

            AuditLog_AddRecord(pBefore, pAfter, pUser, pAction)
        End If


    End Sub

    ''' <summary>
    ''' Works like AuditLog_AddWithKeys, but also passes a reason through to the record.
    ''' </summary>
    Public Sub AuditLog_Add(pType As String, pKeys As String, Optional pBefore As String = "", Optional pAfter As String = "", Optional pUser As String = "", Optional pAction As String = "", Optional pReason As String = "")

        Dim K As String()
        Dim KVP(1) As String
        Dim K1 As Integer


        Type = pType

        If tActive Then

            K = Split(pKeys, "|")
            For K1 = 0 To UBound(K)
                If InStr(K(K1), "=") <> 0 Then
                    KVP = Split(K(K1), "=")
                    KeyValue_Add(KVP(0), KVP(1))
                End If
            Next

            AuditLog_AddRecord(pBefore, pAfter, pUser, pAction, pReason)
        End If

    End Sub

    Public Sub AuditLog_AddRecord(pBefore As String, pAfter As String, pUser As String, Optional pAction As String = "", Optional pReason As String = "")

        Dim id As Long
        Dim step1 As String


        ' When the type has no configured keys, nothing is written at all.
        If Keys.Count > 0 Then

            id = AuditLog_DBAdd(Type, pUser, pAction, pBefore, pAfter, pReason)

            step1 = "Add Keys"

            ' If the insert returns 0, the key rows are skipped, but the values are still reset.
            If id <> 0 Then AuditLogKeys_Add(id)

            step1 = "Reset Keys"
            ' Clearing the values stops them carrying over to the next record of the same type.
            Keys_Reset()

        End If

    End Sub


    Private Sub AuditLogKeys_Add(pID As Long)
        Dim aKey As clsKey

        'Loop through keys and add
        For Each aKey In Keys
            ' Calls the three-argument overload, which inserts one AuditLogKey row.
            AuditLogKeys_Add(pID, aKey.Name, aKey.Value)
        Next
    End Sub

    Private Sub Keys_Get(pType As String)
        Dim ds As DataSet
        Dim row As DataRow
        Dim K As clsKey

        If Keys Is Nothing Then
            Keys = New Collection
        End If
        ' Empties the collection loaded for the previous type before the new keys are added.
        While Keys.Count > 0
            Keys.Remove(1)
        End While

        ds = Keys_DBGet(pType)
        For Each row In ds.Tables(0).Rows
            K = New clsKey
            K.Name = row.Item("KeyName")
            ' The key name doubles as the Collection key, so Key_Get can find it by name; a
            ' duplicate name makes Add throw.
            Keys.Add(K, row.Item("KeyName"))
        Next

        If (Not (ds Is Nothing)) Then
            ds.Dispose()
        End If
    End Sub

    Private Sub Keys_Reset()
        Dim aKey As clsKey
        'Loop through keys and reset
        For Each aKey In Keys
            aKey.Value = ""
        Next
    End Sub

    Public Sub KeyValue_Add(pKeyName As String, pKeyValue As String)
        Dim K As clsKey
        K = Key_Get(pKeyName)
        If K IsNot Nothing Then
            K.Value = pKeyValue
        End If
    End Sub

    Private Function Key_Get(pKeyName As String) As clsKey
        Try
            ' Collection.Item throws for an unknown name, so names that are not configured map to
            ' Nothing and are ignored by KeyValue_Add.
            Key_Get = Keys.Item(pKeyName)
        Catch ex As Exception
            Key_Get = Nothing
        End Try
    End Function

    Private Function IsAuditTypeActive(pAuditType As String) As Boolean
        Dim strSQL As String
        Dim dsData As DataSet

        strSQL = "SELECT * FROM AuditType WHERE Type = '" & Replace(pAuditType, "'", "''") & "'"

        dsData = _cCN.Open(strSQL, 60)

        If dsData.Tables(0).Rows.Count > 0 Then
            ' The comparison ignores case, so "y" counts as active; a missing type row means
            ' inactive.
            IsAuditTypeActive = (UCase(dsData.Tables(0).Rows(0).Item("Active")) = "Y")
        Else
            IsAuditTypeActive = False
        End If
        If (Not (dsData Is Nothing)) Then
            dsData.Dispose()
        End If

    End Function

    Private Function Keys_DBGet(pAuditType As String) As DataSet
        Keys_DBGet = Nothing


        Dim strSQL As String
        strSQL = "SELECT * FROM AuditTypeKey Where Type = '" & Replace(pAuditType, "'", "''") & "'"

        Keys_DBGet = _cCN.Open(strSQL, 60)
    End Function

    Private Sub AuditLogKeys_Add(pLogID As Long, pKeyName As String, pKeyValue As String)
        Dim strSQL As String

        strSQL = "INSERT INTO AuditLogKey (LogID, KeyName, KeyValue) VALUES (" & pLogID & ",'" & Replace(pKeyName, "'", "''") & "','" & Replace(pKeyValue, "'", "''") & "')"

        _cCN.Execute(strSQL)
    End Sub

    Private Function AuditLog_DBAdd(pType As String, pUserID As String, pAction As String, pBefore As String, pAfter As String, pReason As String) As Long

        Dim strSQL As String
        Dim id As Long


        ' The INSERT and SELECT SCOPE_IDENTITY() run as one batch, so the scalar returned is the
        ' identity of the row just inserted (SQL Server).
        strSQL = "INSERT INTO AuditLog (Type, DateTime, UserID, Action, Before, After, Reason)" & vbCrLf
        strSQL = strSQL & "VALUES ("
        strSQL = strSQL & "'" & Replace(pType, "'", "''") & "'," & vbCrLf
        strSQL = strSQL & "'" & Now.ToString("s") & "'," & vbCrLf 'ISO 8601, read the same in every culture
        strSQL = strSQL & "'" & Replace(pUserID, "'", "''") & "'," & vbCrLf
        strSQL = strSQL & "'" & Replace(pAction, "'", "''") & "'," & vbCrLf
        strSQL = strSQL & "'" & Replace(pBefore, "'", "''") & "'," & vbCrLf
        strSQL = strSQL & "'" & Replace(pAfter, "'", "''") & "'," & vbCrLf
        strSQL = strSQL & "'" & Replace(pReason, "'", "''") & "'" & vbCrLf
        strSQL = strSQL & ")" & vbCrLf & vbCrLf
        strSQL = strSQL & "SELECT SCOPE_IDENTITY()"

        ' The scalar result is converted to Long and becomes the LogID for the key rows.
        id = _cCN.ExecuteScalar(strSQL)

        Return id

    End Function

End Class
