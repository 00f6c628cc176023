' Manages branches for a SQLite-backed client. It reads, creates, updates and soft-deletes branch
' rows, links records of five kinds to branches through one linking table per kind, and tracks
' which branches the session is authorized for and has active. InitializeBranching, or
' DisableBranching, must run first: it fills the shared authorized and active lists, sets the
' initialized flag and builds in-memory caches holding a set of record IDs per active branch plus
' one unified set per record kind. The filtering helpers then either answer from those caches or
' build SQL JOIN and WHERE fragments, with matching parameters, for the caller's own queries.
' SwitchTo replaces the active list, rebuilds the caches and saves the choice as a local setting,
' while link writes adjust the per-branch caches directly. Shared events report initialization,
' switches and branch changes.
Imports System.Data.SQLite
Imports System.Drawing
Imports System.Text
Imports DalraBex.Framework.CompilerExtensions

''' <summary>
''' Everything except the constructor and ColumnMaxLengths is Shared, so the authorized list, active
''' list, flag and caches exist once per process and are seen by every caller, not per instance.
''' </summary>
Public Class Branches
    Inherits DataAccess

    ''' <summary>
    ''' Deleting is a soft delete. The row stays and gets Archived set, so SQL_SELECT_ALL and the
    ''' assigned-branch query leave it out, while SQL_SELECT still returns it with Archived True.
    ''' </summary>
    Friend Const SQL_DELETE As String = "UPDATE Branches SET Archived = 1, ClientChanged = 1 WHERE ID = @ID"
    ''' <summary>
    ''' New rows always start unarchived with ClientChanged set. LastModifiedBy is not written here,
    ''' and the creation and modification times come from the caller's parameters.
    ''' </summary>
    Friend Const SQL_INSERT As String = "INSERT INTO Branches (ID, Name, Color, CreationDate, LastModified, Archived, ClientChanged) " & _
        "VALUES (@ID, @Name, @Color, @CreationDate, @LastModified, 0, 1)"
    ''' <summary>
    ''' Overwrites every editable column from the caller's Branch, including Archived, so passing
    ''' Archived True hides the branch the same way SQL_DELETE does.
    ''' </summary>
    Friend Const SQL_UPDATE As String = "UPDATE Branches SET Name = @Name, Color = @Color, LastModified = @LastModified, LastModifiedBy = @LastModifiedBy, Archived = @Archived, ClientChanged = 1 WHERE ID = @ID"
    Friend Const SQL_SELECT As String = "SELECT * FROM Branches WHERE ID = @ID"
    ''' <summary>
    ''' A NULL Archived counts as not archived, the same rule the link-table queries in this class
    ''' use. Rows come back sorted by Name, which fixes the order of GetAllBranches after any
    ''' leading Unclassified entry.
    ''' </summary>
    Friend Const SQL_SELECT_ALL As String = "SELECT * FROM Branches WHERE (Archived IS NULL OR Archived = 0) ORDER BY Name ASC"

    ''' <summary>
    ''' Raised by SwitchTo only after the new active list is in place and the caches are rebuilt.
    ''' The first argument is a copy of the previous active list and the second is the new list
    ''' itself.
    ''' </summary>
    Public Delegate Sub BranchesChangedEventHandler(oldBranches As List(Of Branch), newBranches As List(Of Branch))
    Public Shared Event BranchesChanged As BranchesChangedEventHandler

    ''' <summary>
    ''' Raised at the end of InitializeBranching, after the caches are refreshed. Both arguments can
    ''' be Nothing when branching was disabled or no user was given.
    ''' </summary>
    Public Delegate Sub BranchesInitializedEventHandler(authorizedBranches As ObjectModel.ReadOnlyCollection(Of Branch), activeBranches As ObjectModel.ReadOnlyCollection(Of Branch))
    Public Shared Event BranchesInitialized As BranchesInitializedEventHandler

    ''' <summary>
    ''' BranchCreated, BranchUpdated and BranchDeleted each carry the branch as read back from the
    ''' database after a write that touched a row, not the object the caller passed in.
    ''' </summary>
    Public Delegate Sub BranchCreatedEventHandler(createdBranch As Branch)
    Public Shared Event BranchCreated As BranchCreatedEventHandler

    Public Delegate Sub BranchUpdatedEventHandler(updatedBranch As Branch)
    Public Shared Event BranchUpdated As BranchUpdatedEventHandler

    Public Delegate Sub BranchDeletedEventHandler(deletedBranch As Branch)
    Public Shared Event BranchDeleted As BranchDeletedEventHandler

    ''' <summary>
    ''' Together with _IsInitialized these lists tell the modes apart: not started, disabled with
    ''' both lists Nothing, and on with both lists set. SwitchTo and the initializers assign a new
    ''' list rather than editing the old one.
    ''' </summary>
    Private Shared _ActiveBranches As List(Of Branch)
    Private Shared _AuthorizedBranches As List(Of Branch)

    Public Shared ReadOnly Property ActiveBranches As ObjectModel.ReadOnlyCollection(Of Branch)
        Get
            ' AsReadOnly wraps the current list without copying it. A wrapper taken before
            ' SwitchTo keeps showing the old selection, because SwitchTo assigns a new list
            ' instead of changing this one.
            Return If(_ActiveBranches Is Nothing, Nothing, _ActiveBranches.AsReadOnly)
        End Get
    End Property

    Public Shared ReadOnly Property AuthorizedBranches As ObjectModel.ReadOnlyCollection(Of Branch)
        Get
            Return If(_AuthorizedBranches Is Nothing, Nothing, _AuthorizedBranches.AsReadOnly)
        End Get
    End Property

    ''' <summary>
    ''' Set only by InitializeBranching and never reset in this class, so it records that
    ''' initialization ran, not that branching is on.
    ''' </summary>
    Private Shared Property _IsInitialized As Boolean

    Public Shared ReadOnly Property IsInitialized As Boolean
        Get
            ' True only when branching is on: initialization has run and both lists exist. After
            ' DisableBranching this stays False even though initialization ran.
            Return _IsInitialized AndAlso _ActiveBranches IsNot Nothing AndAlso _AuthorizedBranches IsNot Nothing
        End Get
    End Property

    Public Shared ReadOnly Property IsAllBranchesAuthorized As Boolean
        Get
            ' The disabled mode, in which every filter passes records through unchanged. If only
            ' one list is Nothing, for example when authorized IDs are given with a Guid.Empty
            ' user, neither this property nor IsInitialized is True.
            Return _IsInitialized AndAlso _ActiveBranches Is Nothing AndAlso _AuthorizedBranches Is Nothing
        End Get
    End Property

    Private _ColumnMaxLengths As Dictionary(Of String, Integer)
    ''' <summary>
    ''' Reports per-column length limits to the DataAccess base class. Only Name is limited, to 100
    ''' characters.
    ''' </summary>
    Public Overrides ReadOnly Property ColumnMaxLengths As System.Collections.Generic.Dictionary(Of String, Integer)
        Get
            Return _ColumnMaxLengths
        End Get
    End Property

    Public Sub New()
        MyBase.New()
        _ColumnMaxLengths = New Dictionary(Of String, Integer)
        _ColumnMaxLengths.Add("Name", 100)
    End Sub

    ''' <summary>
    ''' TableNames, RecordTypes, LinkTypes, LinkingTableNames and LinkingTableColumnNames must stay
    ''' in step. Each record kind needs an entry in all of them and in both caches below, because
    ''' lookups index them directly and throw on a missing key.
    ''' </summary>
    Public Shared ReadOnly TableNames As New Dictionary(Of Branch.RecordType, String) From {
        {Branch.RecordType.CUSTOMERS, "Customers"},
        {Branch.RecordType.DESTINATIONS, "Destinations"},
        {Branch.RecordType.TRACKING, "Tracking"},
        {Branch.RecordType.USERS, "Users"},
        {Branch.RecordType.VEHICLES, "Vehicles"}
    }

    ''' <summary>
    ''' Reverse of TableNames, for finding a record kind from a table name.
    ''' </summary>
    Public Shared ReadOnly RecordTypes As New Dictionary(Of String, Branch.RecordType) From {
       {"Customers", Branch.RecordType.CUSTOMERS},
       {"Destinations", Branch.RecordType.DESTINATIONS},
       {"Tracking", Branch.RecordType.TRACKING},
       {"Users", Branch.RecordType.USERS},
       {"Vehicles", Branch.RecordType.VEHICLES}
   }

    ''' <summary>
    ''' Reverse of LinkingTableNames, for finding a record kind from a linking table name.
    ''' </summary>
    Public Shared ReadOnly LinkTypes As New Dictionary(Of String, Branch.RecordType) From {
       {"CustomersBranchesLink", Branch.RecordType.CUSTOMERS},
       {"DestinationsBranchesLink", Branch.RecordType.DESTINATIONS},
       {"TrackingBranchesLink", Branch.RecordType.TRACKING},
       {"UsersBranchesLink", Branch.RecordType.USERS},
       {"VehiclesBranchesLink", Branch.RecordType.VEHICLES}
   }

    Public Shared ReadOnly LinkingTableNames As New Dictionary(Of Branch.RecordType, String) From {
        {Branch.RecordType.CUSTOMERS, "CustomersBranchesLink"},
        {Branch.RecordType.DESTINATIONS, "DestinationsBranchesLink"},
        {Branch.RecordType.TRACKING, "TrackingBranchesLink"},
        {Branch.RecordType.USERS, "UsersBranchesLink"},
        {Branch.RecordType.VEHICLES, "VehiclesBranchesLink"}
    }

    ''' <summary>
    ''' Column in each linking table that holds the linked record's ID. TRACKING records live in the
    ''' Tracking table and are keyed in their link table by OrderID.
    ''' </summary>
    Public Shared ReadOnly LinkingTableColumnNames As New Dictionary(Of Branch.RecordType, String) From {
        {Branch.RecordType.CUSTOMERS, "CustomerID"},
        {Branch.RecordType.DESTINATIONS, "DestinationID"},
        {Branch.RecordType.TRACKING, "OrderID"},
        {Branch.RecordType.USERS, "UserID"},
        {Branch.RecordType.VEHICLES, "VehicleID"}
    }

    ''' <summary>
    ''' This can be a large and/or time-consuming collection to generate and refresh.  Cached Hashtables are used here for ditributed and 32-bit support, and for improved performance.
    ''' </summary>
    Public Shared ReadOnly Property BranchRecordCache As New Dictionary(Of Branch.RecordType, Hashtable) From {
            {Branch.RecordType.CUSTOMERS, New Hashtable},
            {Branch.RecordType.DESTINATIONS, New Hashtable},
            {Branch.RecordType.TRACKING, New Hashtable},
            {Branch.RecordType.USERS, New Hashtable},
            {Branch.RecordType.VEHICLES, New Hashtable}
        }

    ''' <summary>
    ''' This could be a large and/or time-consuming collection to generate and refresh.  But it is intended to be updated during the sync process, and refreshed periodically.
    ''' </summary>
    Public Shared ReadOnly Property UnifiedRecordCache As New Dictionary(Of Branch.RecordType, HashSet(Of Guid)) From {
            {Branch.RecordType.CUSTOMERS, New HashSet(Of Guid)},
            {Branch.RecordType.DESTINATIONS, New HashSet(Of Guid)},
            {Branch.RecordType.TRACKING, New HashSet(Of Guid)},
            {Branch.RecordType.USERS, New HashSet(Of Guid)},
            {Branch.RecordType.VEHICLES, New HashSet(Of Guid)}
        }

    ''' <summary>
    ''' False before initialization or while disabled. Global is only ever active on its own,
    ''' because SwitchTo and InitializeActiveBranches reduce any list containing it to just Global.
    ''' </summary>
    Public Shared ReadOnly Property IsGlobalBranchActive As Boolean
        Get
            Return If(IsInitialized, ActiveBranches.FirstOrDefault(Function(x) x.IsGlobal) IsNot Nothing, False)
        End Get
    End Property

    ''' <summary>
    ''' Unclassified stands for records with no live link to a real branch. When it is active, its
    ''' cached set is built from GetAllDefaultBranchRecordIDs instead of link rows.
    ''' </summary>
    Public Shared ReadOnly Property IsUnclassifiedBranchActive As Boolean
        Get
            Return If(IsInitialized, ActiveBranches.FirstOrDefault(Function(x) x.IsUnclassified) IsNot Nothing, False)
        End Get
    End Property

    ''' <summary>
    ''' Values in the Hashtable are the HashSets built by RefreshRecordCaches, and the set returned
    ''' is the stored set itself, so adding or removing IDs changes the cache. The result is Nothing
    ''' when the branch has no set, for example when it is not active or no refresh has run since it
    ''' became active.
    ''' </summary>
    Public Shared Function GetBranchRecordCache(recordType As Branch.RecordType, branchID As Guid) As HashSet(Of Guid)
        If recordType = Branch.RecordType.None Then Return Nothing
        If BranchRecordCache(recordType).ContainsKey(branchID) Then Return BranchRecordCache(recordType)(branchID)
        Return Nothing
    End Function

    Public Shared Function GetUnifiedRecordCache(recordType As Branch.RecordType) As HashSet(Of Guid)
        ' None gets a new empty set so callers can enumerate it safely. A kind missing from the
        ' dictionary gives Nothing, though all five kinds are preloaded.
        If recordType = Branch.RecordType.None Then Return New HashSet(Of Guid)
        If UnifiedRecordCache.ContainsKey(recordType) Then Return UnifiedRecordCache(recordType)
        Return Nothing
    End Function

    ''' <summary>
    ''' The overloads without a connection open one for the duration of the refresh and dispose it
    ''' when done.
    ''' </summary>
    Public Shared Sub RefreshRecordCaches()
        Using dbConnection = Connection.GetConnection
            RefreshRecordCaches(dbConnection)
        End Using
    End Sub

    Public Shared Sub RefreshRecordCaches(recordType As Branch.RecordType)
        Using dbConnection = Connection.GetConnection
            RefreshRecordCaches(dbConnection, recordType)
        End Using
    End Sub

    ''' <summary>
    ''' Rebuilds each record kind in the order of the cache's keys. Each kind is locked separately,
    ''' so a reader can see some kinds already rebuilt and others not yet.
    ''' </summary>
    Public Shared Sub RefreshRecordCaches(ByRef connection As SQLiteConnection)
        Dim watch As Stopwatch = Stopwatch.StartNew
        For Each recordType In BranchRecordCache.Keys
            RefreshRecordCaches(connection, recordType)
        Next
        watch.Stop()
    End Sub

    Public Shared Sub RefreshRecordCaches(ByRef connection As SQLiteConnection, recordType As Branch.RecordType)
        ' Before initialization or while disabled nothing is rebuilt, and the caches keep their
        ' current contents.
        If IsInitialized Then
            Dim watch As Stopwatch = Stopwatch.StartNew
            ' Locks on this kind's Hashtable so two refreshes of the same kind cannot interleave.
            ' The unified set is cleared and refilled under the same lock.
            SyncLock BranchRecordCache(recordType)
                BranchRecordCache(recordType).Clear()
                UnifiedRecordCache(recordType).Clear()
                ' With Global active both caches stay empty. The filtering helpers bypass the
                ' caches in that mode, so the empty sets hide nothing.
                If IsGlobalBranchActive <> True Then
                    For Each activeBranch As Branch In ActiveBranches
                        ' The set is created before it is fetched back through
                        ' GetBranchRecordCache, so branchCache is never Nothing in the lines that
                        ' follow.
                        If Not BranchRecordCache(recordType).ContainsKey(activeBranch.ID) Then BranchRecordCache(recordType).Add(activeBranch.ID, New HashSet(Of Guid))
                        Dim branchCache As HashSet(Of Guid) = GetBranchRecordCache(recordType, activeBranch.ID)
                        ' Unclassified collects every record that has no live link to a branch
                        ' other than Global. Every other branch collects the record IDs from its
                        ' own live link rows.
                        If activeBranch.IsUnclassified Then
                            For Each recordID In GetAllDefaultBranchRecordIDs(connection, recordType)
                                branchCache.Add(recordID)
                            Next
                        Else : For Each recordID In GetAllBranchRecordIDs(connection, recordType, activeBranch.ID)
                                branchCache.Add(recordID)
                            Next
                        End If
                        ' Example: active A holds {1,2} and B holds {2,3}. After the loop the
                        ' unified set is {1,2,3}, which is what IsAssignedToBranch and the Select
                        ' and Remove helpers test against.
                        Dim unifiedCache As HashSet(Of Guid) = UnifiedRecordCache(recordType)
                        unifiedCache.UnionWith(branchCache)
                    Next
                End If
            End SyncLock
            watch.Stop()
        End If
    End Sub

    ''' <summary>
    ''' The list and array overloads reduce to branch IDs, so only the IDs matter. The Branch
    ''' objects become active again as rebuilt by GetBranch, not as passed.
    ''' </summary>
    Public Shared Function SwitchTo(userID As Guid, branches As List(Of Branch)) As Boolean
        Return SwitchTo(userID, branches.Select(Function(x) x.ID))
    End Function

    Public Shared Function SwitchTo(userID As Guid, branches As Branch()) As Boolean
        Return SwitchTo(userID, branches.Select(Function(x) x.ID))
    End Function

    Public Shared Function SwitchTo(userID As Guid, branchIDs As Guid()) As Boolean
        Return SwitchTo(userID, CType(branchIDs, IEnumerable(Of Guid)))
    End Function

    Public Shared Function SwitchTo(userID As Guid, branchIDs As IEnumerable(Of Guid)) As Boolean
        ' Guid cannot be null, so Nothing here compares against Guid.Empty.
        If userID = Nothing Then Throw New ArgumentNullException("userID")
        ' Global and Unclassified exist only in memory, so they pass without a database check.
        ' Every other ID must be found in the Branches table, or the switch is refused before any
        ' state changes.
        If branchIDs.All(Function(x) (x = Branch.Global.ID OrElse x = Branch.Unclassified.ID) OrElse DataAccess.RecordExists(x, "Branches", False)) Then
            Dim newBranches As List(Of Branch) = Nothing
            Dim oldBranches = ActiveBranches
            ' Global overrides the rest. IDs {A, Global} make the active list just [Global].
            If branchIDs.Contains(Branch.Global.ID) Then
                newBranches = New List(Of Branch)({Branch.Global})
            Else : newBranches = branchIDs.Select(Function(x) GetBranch(x)).ToList
            End If
            ' The new list is assigned before the refresh because RefreshRecordCaches builds from
            ' ActiveBranches.
            _ActiveBranches = newBranches
            Using dbConnection = Connection.GetConnection
                RefreshRecordCaches(dbConnection)
                ' Saves all requested IDs joined with commas, including any passed alongside
                ' Global. InitializeActiveBranches reads this setting back on the next start.
                LocalSettings.SaveSetting(dbConnection, "CurrentBranchIDs", String.Join(",", branchIDs))
            End Using
            ' oldBranches wraps the previous list, which SwitchTo replaced rather than changed, so
            ' ToList yields the previous selection.
            RaiseEvent BranchesChanged(oldBranches.ToList, _ActiveBranches)
            Return True
        Else
            ' Reports the first ID that fails the database lookup. The escaped braces put the
            ' upper-cased ID inside curly braces in the message.
            Dim nonExistentID = branchIDs.FirstOrDefault(Function(x) Not DataAccess.RecordExists(x, "Branches", False))
            Throw New InvalidOperationException(String.Format("Branch with ID {{{0}}} does not exist.", nonExistentID.ToString.ToUpper))
        End If
    End Function

    Public Shared Sub DisableBranching()
        ' Allowed only while branching is not on.
        If IsInitialized Then Throw New InvalidOperationException("Branches already disabled.")
        ' Passes Guid.Empty as the user and no ID string. InitializeActiveBranches then leaves the
        ' active list Nothing, so IsInitialized stays False.
        InitializeBranching(Nothing, Nothing)
    End Sub

    Public Shared Sub InitializeBranching(userID As Guid, authorizedBranchIDString As String)
        ' Order matters. Active branches are chosen from the authorized list, so that list comes
        ' first. _IsInitialized must be set before RefreshRecordCaches, which does nothing
        ' otherwise, and listeners hear of it only after the caches exist.
        InitializeAuthorizedBranches(authorizedBranchIDString)
        InitializeActiveBranches(userID)
        _IsInitialized = True
        RefreshRecordCaches()
        RaiseEvent BranchesInitialized(AuthorizedBranches, ActiveBranches)
    End Sub

    Private Shared Sub InitializeActiveBranches(userID As Guid)
        ' Throws if branching is already on or an active list exists. After DisableBranching both
        ' checks pass, so initialization may run again.
        If IsInitialized OrElse ActiveBranches IsNot Nothing Then Throw New InvalidOperationException("Active branches are already initialized.")
        ' No user, or no authorized list, means no active list. With an authorized list present
        ' this leaves IsInitialized False.
        If userID = Nothing Then
            _ActiveBranches = Nothing
        ElseIf AuthorizedBranches Is Nothing Then
            _ActiveBranches = Nothing
        Else : Dim currentBranchIDs As List(Of Guid) = LocalSettings.LoadSetting(Of String)("CurrentBranchIDs", String.Empty).ToGuidList()
            Dim activeList As List(Of Branch) = AuthorizedBranches.Where(Function(x) currentBranchIDs.Contains(x.ID)).ToList
            ' Fallback: if none of the saved IDs is still authorized, every authorized branch
            ' becomes active. Example: saved A,B with authorized [A, C] gives [A], while saved D
            ' gives [A, C].
            If activeList?.Count = 0 Then activeList = AuthorizedBranches.ToList
            ' Intersect also drops duplicate entries from the chosen list.
            activeList = activeList.Intersect(AuthorizedBranches).ToList
            ' Global is active only on its own, as in SwitchTo.
            If activeList.Contains(Branch.Global) Then activeList = New List(Of Branch)({Branch.Global})
            _ActiveBranches = activeList
        End If
    End Sub

    Public Shared Sub InitializeAuthorizedBranches(authorizedBranchIDString As String)
        ' Blank input means no authorized list at all, which InitializeActiveBranches turns into
        ' no active list.
        If authorizedBranchIDString.IsNullOrWhiteSpace Then
            _AuthorizedBranches = Nothing
        Else : Dim authorizedList As List(Of Branch) = New List(Of Branch)
            Dim authorizedBranchIDs = authorizedBranchIDString.ToGuidList()
            For Each authBranchID In authorizedBranchIDs
                Dim foundBranch = GetBranch(authBranchID)
                ' IDs with no branch row are dropped without an error. Global and Unclassified IDs
                ' resolve without the database.
                If foundBranch IsNot Nothing Then authorizedList.Add(foundBranch)
            Next
            ' Global is granted only when the list covers every stored branch and Unclassified
            ' too. With branches A and B, the IDs of A and B alone do not qualify, but A, B and
            ' Unclassified's ID do, and Global is then put first.
            If GetAllBranches(True).All(Function(x) authorizedList.Contains(x)) Then authorizedList.Insert(0, Branch.Global)
            _AuthorizedBranches = authorizedList
        End If
    End Sub

    ''' <summary>
    ''' Global and Unclassified are returned as the shared in-memory instances without opening a
    ''' connection.
    ''' </summary>
    Public Shared Function GetBranch(branchID As Guid) As Branch
        If branchID = Branch.Unclassified.ID Then
            Return Branch.Unclassified
        ElseIf branchID = Branch.Global.ID Then
            Return Branch.Global
        Else
            Using dbConnection = Connection.GetConnection
                Return GetBranch(dbConnection, branchID)
            End Using
        End If
    End Function

    Public Shared Function GetBranch(ByRef connection As SQLiteConnection, branchID As Guid) As Branch
        If branchID = Branch.Unclassified.ID Then
            Return Branch.Unclassified
        ElseIf branchID = Branch.Global.ID Then
            Return Branch.Global
        Else
            ' SQL_SELECT does not filter on Archived, so an archived branch still loads, with
            ' Archived True. No row gives Nothing.
            Using cmd As New SQLiteCommand(SQL_SELECT, connection)
                cmd.Parameters.AddWithValue("@ID", branchID)
                Using dataReader = cmd.ExecuteReader
                    If dataReader.Read Then
                        Dim loadedBranch As New Branch()
                        With dataReader
                            loadedBranch.ID = .GetGuid("ID")
                            loadedBranch.Name = .GetStringOrDefault("Name")
                            ' Color is stored as an HTML color string, and LastModified is
                            ' converted to local time on load.
                            loadedBranch.Color = ColorTranslator.FromHtml(.GetStringOrDefault("Color"))
                            loadedBranch.LastModified = .GetDateTimeOrDefault("LastModified").ToLocalTime
                            loadedBranch.LastModifiedBy = .GetGuidOrDefault("LastModifiedBy")
                            loadedBranch.SyncVersion = .GetLongOrDefault("SyncVersion")
                            loadedBranch.Archived = .GetBooleanOrDefault("Archived")
                        End With
                        Return loadedBranch
                    End If
                End Using
            End Using
            Return Nothing
        End If
    End Function

    Public Shared Sub AssignBranches(ByRef connection As SQLiteConnection, customer As Customer, branches As String, Optional ByRef transaction As SQLiteTransaction = Nothing)
        ' Each typed overload maps its entity to a record kind and ID. A Nothing entity becomes
        ' Guid.Empty, which the core overload treats as nothing to do. The string overloads parse
        ' the branch list with ToBranchList on the same connection.
        AssignBranches(connection, Branch.RecordType.CUSTOMERS, If(customer Is Nothing, Guid.Empty, customer.ID), branches.ToBranchList(connection), transaction)
    End Sub

    Public Shared Sub AssignBranches(ByRef connection As SQLiteConnection, location As Destination, branches As String, Optional ByRef transaction As SQLiteTransaction = Nothing)
        AssignBranches(connection, Branch.RecordType.DESTINATIONS, If(location Is Nothing, Guid.Empty, location.ID), branches.ToBranchList(connection), transaction)
    End Sub

    Public Shared Sub AssignBranches(ByRef connection As SQLiteConnection, order As Order, branches As String, Optional ByRef transaction As SQLiteTransaction = Nothing)
        AssignBranches(connection, Branch.RecordType.TRACKING, If(order Is Nothing, Guid.Empty, order.ID), branches.ToBranchList(connection), transaction)
    End Sub

    Public Shared Sub AssignBranches(ByRef connection As SQLiteConnection, user As User, branches As String, Optional ByRef transaction As SQLiteTransaction = Nothing)
        AssignBranches(connection, Branch.RecordType.USERS, If(user Is Nothing, Guid.Empty, user.ID), branches.ToBranchList(connection), transaction)
    End Sub

    Public Shared Sub AssignBranches(ByRef connection As SQLiteConnection, vehicle As Vehicle, branches As String, Optional ByRef transaction As SQLiteTransaction = Nothing)
        AssignBranches(connection, Branch.RecordType.VEHICLES, If(vehicle Is Nothing, Guid.Empty, vehicle.ID), branches.ToBranchList(connection), transaction)
    End Sub

    Public Shared Sub AssignBranches(ByRef connection As SQLiteConnection, customer As Customer, branches As IEnumerable(Of Branch), Optional ByRef transaction As SQLiteTransaction = Nothing)
        AssignBranches(connection, Branch.RecordType.CUSTOMERS, If(customer Is Nothing, Guid.Empty, customer.ID), branches, transaction)
    End Sub

    Public Shared Sub AssignBranches(ByRef connection As SQLiteConnection, location As Destination, branches As IEnumerable(Of Branch), Optional ByRef transaction As SQLiteTransaction = Nothing)
        AssignBranches(connection, Branch.RecordType.DESTINATIONS, If(location Is Nothing, Guid.Empty, location.ID), branches, transaction)
    End Sub

    Public Shared Sub AssignBranches(ByRef connection As SQLiteConnection, order As Order, branches As IEnumerable(Of Branch), Optional ByRef transaction As SQLiteTransaction = Nothing)
        AssignBranches(connection, Branch.RecordType.TRACKING, If(order Is Nothing, Guid.Empty, order.ID), branches, transaction)
    End Sub

    Public Shared Sub AssignBranches(ByRef connection As SQLiteConnection, user As User, branches As IEnumerable(Of Branch), Optional ByRef transaction As SQLiteTransaction = Nothing)
        AssignBranches(connection, Branch.RecordType.USERS, If(user Is Nothing, Guid.Empty, user.ID), branches, transaction)
    End Sub

    Public Shared Sub AssignBranches(ByRef connection As SQLiteConnection, vehicle As Vehicle, branches As IEnumerable(Of Branch), Optional ByRef transaction As SQLiteTransaction = Nothing)
        AssignBranches(connection, Branch.RecordType.VEHICLES, If(vehicle Is Nothing, Guid.Empty, vehicle.ID), branches, transaction)
    End Sub

    Public Shared Sub AssignBranches(ByRef connection As SQLiteConnection, recordType As Branch.RecordType, id As Guid, branches As String, Optional ByRef transaction As SQLiteTransaction = Nothing)
        AssignBranches(connection, recordType, id, branches.ToBranchList(connection), transaction)
    End Sub

    Public Shared Sub AssignBranches(ByRef connection As SQLiteConnection, recordType As Branch.RecordType, id As Guid, branches As IEnumerable(Of Branch), Optional ByRef transaction As SQLiteTransaction = Nothing)
        ' An empty record ID is ignored before any link is touched.
        If id = Nothing Then Exit Sub
        ' All existing links are archived first, so the result is exactly the given branches, not
        ' a merge. Assigning [B] to a record linked to A leaves only B live.
        UnassignBranches(connection, recordType, id, transaction)
        If branches IsNot Nothing Then
            ' Unclassified and archived branches get no link, so assigning only Unclassified
            ' leaves the record with no live link. GetAssignedBranches then reports it as
            ' Unclassified. Global is skipped inside LinkRecord.
            For Each branchItem In branches
                'The UnassignBranches() method marks branch records as "Archived = 1". And the LinkRecord() method assigns them as "Archived = 0".
                If Not branchItem.IsUnclassified AndAlso Not branchItem.Archived Then LinkRecord(connection, recordType, branchItem.ID, id, transaction)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Each typed overload archives every link of the entity. A Nothing entity maps to Guid.Empty,
    ''' which UnlinkRecordFromAll ignores.
    ''' </summary>
    Public Shared Sub UnassignBranches(ByRef connection As SQLiteConnection, customer As Customer, Optional ByRef transaction As SQLiteTransaction = Nothing)
        UnlinkRecordFromAll(connection, Branch.RecordType.CUSTOMERS, If(customer Is Nothing, Guid.Empty, customer.ID), transaction)
    End Sub

    Public Shared Sub UnassignBranches(ByRef connection As SQLiteConnection, location As Destination, Optional ByRef transaction As SQLiteTransaction = Nothing)
        UnlinkRecordFromAll(connection, Branch.RecordType.DESTINATIONS, If(location Is Nothing, Guid.Empty, location.ID), transaction)
    End Sub

    Public Shared Sub UnassignBranches(ByRef connection As SQLiteConnection, order As Order, Optional ByRef transaction As SQLiteTransaction = Nothing)
        UnlinkRecordFromAll(connection, Branch.RecordType.TRACKING, If(order Is Nothing, Guid.Empty, order.ID), transaction)
    End Sub

    Public Shared Sub UnassignBranches(ByRef connection As SQLiteConnection, vehicle As Vehicle, Optional ByRef transaction As SQLiteTransaction = Nothing)
        UnlinkRecordFromAll(connection, Branch.RecordType.VEHICLES, If(vehicle Is Nothing, Guid.Empty, vehicle.ID), transaction)
    End Sub

    Public Shared Sub UnassignBranches(ByRef connection As SQLiteConnection, user As User, Optional ByRef transaction As SQLiteTransaction = Nothing)
        UnlinkRecordFromAll(connection, Branch.RecordType.USERS, If(user Is Nothing, Guid.Empty, user.ID), transaction)
    End Sub

    Public Shared Sub UnassignBranches(ByRef connection As SQLiteConnection, recordType As Branch.RecordType, id As Guid, Optional ByRef transaction As SQLiteTransaction = Nothing)
        If id = Nothing Then Exit Sub
        UnlinkRecordFromAll(connection, recordType, id, transaction)
    End Sub

    ''' <summary>
    ''' These overloads open their own connection. The ones taking a connection reuse it, so they
    ''' can run inside the caller's work.
    ''' </summary>
    Public Shared Function GetAssignedBranches(customer As Customer) As List(Of Branch)
        Using dbConnection = Connection.GetConnection
            Return GetAssignedBranches(dbConnection, Branch.RecordType.CUSTOMERS, If(customer Is Nothing, Guid.Empty, customer.ID))
        End Using
    End Function

    Public Shared Function GetAssignedBranches(order As Order) As List(Of Branch)
        Using dbConnection = Connection.GetConnection
            Return GetAssignedBranches(dbConnection, Branch.RecordType.TRACKING, If(order Is Nothing, Guid.Empty, order.ID))
        End Using
    End Function

    Public Shared Function GetAssignedBranches(location As Destination) As List(Of Branch)
        Using dbConnection = Connection.GetConnection
            Return GetAssignedBranches(dbConnection, Branch.RecordType.DESTINATIONS, If(location Is Nothing, Guid.Empty, location.ID))
        End Using
    End Function

    Public Shared Function GetAssignedBranches(user As User) As List(Of Branch)
        Using dbConnection = Connection.GetConnection
            Return GetAssignedBranches(dbConnection, Branch.RecordType.USERS, If(user Is Nothing, Guid.Empty, user.ID))
        End Using
    End Function

    Public Shared Function GetAssignedBranches(vehicle As Vehicle) As List(Of Branch)
        Using dbConnection = Connection.GetConnection
            Return GetAssignedBranches(dbConnection, Branch.RecordType.VEHICLES, If(vehicle Is Nothing, Guid.Empty, vehicle.ID))
        End Using
    End Function

    Public Shared Function GetAssignedBranches(recordType As Branch.RecordType, id As Guid) As List(Of Branch)
        Using dbConnection = Connection.GetConnection
            Return GetAssignedBranches(dbConnection, recordType, id)
        End Using
    End Function

    Public Shared Function GetAssignedBranches(ByRef connection As SQLiteConnection, customer As Customer) As List(Of Branch)
        Return GetAssignedBranches(connection, Branch.RecordType.CUSTOMERS, If(customer Is Nothing, Guid.Empty, customer.ID))
    End Function

    Public Shared Function GetAssignedBranches(ByRef connection As SQLiteConnection, order As Order) As List(Of Branch)
        Return GetAssignedBranches(connection, Branch.RecordType.TRACKING, If(order Is Nothing, Guid.Empty, order.ID))
    End Function

    Public Shared Function GetAssignedBranches(ByRef connection As SQLiteConnection, location As Destination) As List(Of Branch)
        Return GetAssignedBranches(connection, Branch.RecordType.DESTINATIONS, If(location Is Nothing, Guid.Empty, location.ID))
    End Function

    Public Shared Function GetAssignedBranches(ByRef connection As SQLiteConnection, user As User) As List(Of Branch)
        Return GetAssignedBranches(connection, Branch.RecordType.USERS, If(user Is Nothing, Guid.Empty, user.ID))
    End Function

    Public Shared Function GetAssignedBranches(ByRef connection As SQLiteConnection, vehicle As Vehicle) As List(Of Branch)
        Return GetAssignedBranches(connection, Branch.RecordType.VEHICLES, If(vehicle Is Nothing, Guid.Empty, vehicle.ID))
    End Function

    Public Shared Function GetAssignedBranches(ByRef connection As SQLiteConnection, recordType As Branch.RecordType, id As Guid) As List(Of Branch)
        ' An empty ID gives an empty list, not [Unclassified].
        If id = Nothing Then Return New List(Of Branch)
        Dim assignedBranches As New List(Of Branch)()
        Dim linkTable As String = LinkingTableNames(recordType)
        Dim linkTableIDColumnName As String = LinkingTableColumnNames(recordType)
        ' The Branches.Archived filter removes links to archived branches, and the link-table
        ' filter removes archived links. The format arguments are the link table, repeated, plus
        ' its ID column once.
        Using command As New SQLiteCommand(String.Format("
                SELECT Branches.ID, Branches.Name, Branches.Color, Branches.LastModified, Branches.LastModifiedBy, Branches.SyncVersion, Branches.Archived 
                FROM {0} 
                LEFT JOIN Branches ON Branches.ID = {1}.BranchID
                WHERE {2}.{3} = @ID  
                AND (Branches.Archived IS NULL OR Branches.Archived = 0) 
                AND ({4}.Archived IS NULL OR {5}.Archived = 0)",
                  linkTable, linkTable, linkTable, linkTableIDColumnName, linkTable, linkTable), connection)
            command.Parameters.AddWithValue("@ID", id)
            Using dataReader = command.ExecuteReader
                While dataReader.Read()
                    With dataReader
                        Dim assignedBranch As New Branch()
                        assignedBranch.ID = .GetGuidOrDefault("ID")
                        assignedBranch.Name = .GetStringOrDefault("Name")
                        assignedBranch.Color = ColorTranslator.FromHtml(.GetStringOrDefault("Color"))
                        assignedBranch.LastModified = .GetDateTimeOrDefault("LastModified").ToLocalTime
                        assignedBranch.LastModifiedBy = .GetGuidOrDefault("LastModifiedBy")
                        assignedBranch.SyncVersion = .GetLongOrDefault("SyncVersion")
                        assignedBranch.Archived = .GetBooleanOrDefault("Archived")
                        assignedBranches.Add(assignedBranch)
                    End With
                End While
            End Using
        End Using
        ' A record with no live link to a live branch counts as Unclassified. Example: a customer
        ' whose only link points to an archived branch returns [Unclassified].
        If assignedBranches.Count = 0 Then assignedBranches.Add(Branch.Unclassified)
        Return assignedBranches
    End Function

    Public Shared Function GetAllBranches(includeUnclassifiedBranch As Boolean) As List(Of Branch)
        Using dbConnection = Connection.GetConnection
            Return GetAllBranches(dbConnection, includeUnclassifiedBranch)
        End Using
    End Function

    Public Shared Function GetAllBranches(ByRef connection As SQLiteConnection, includeUnclassifiedBranch As Boolean) As List(Of Branch)
        Dim allBranches As New List(Of Branch)()
        ' Unclassified, when requested, comes first. Global is never included, and archived
        ' branches are left out by SQL_SELECT_ALL.
        If includeUnclassifiedBranch Then allBranches.Add(Branch.Unclassified)
        Using command As New SQLiteCommand(SQL_SELECT_ALL, connection)
            Using dataReader = command.ExecuteReader()
                While dataReader.Read()
                    With dataReader
                        Dim loadedBranch As New Branch()
                        loadedBranch.ID = .GetGuid("ID")
                        loadedBranch.Name = .GetStringOrDefault("Name")
                        loadedBranch.Color = ColorTranslator.FromHtml(.GetStringOrDefault("Color"))
                        loadedBranch.LastModified = .GetDateTimeOrDefault("LastModified").ToLocalTime
                        loadedBranch.LastModifiedBy = .GetGuidOrDefault("LastModifiedBy")
                        loadedBranch.SyncVersion = .GetLongOrDefault("SyncVersion")
                        loadedBranch.Archived = .GetBooleanOrDefault("Archived")
                        allBranches.Add(loadedBranch)
                    End With
                End While
            End Using
        End Using
        Return allBranches
    End Function

    Public Shared Function IsAllBranchesActive() As Boolean
        ' Global means all branches. Without Unclassified, records with no branch stay hidden, so
        ' the answer is False. Only otherwise is the database consulted.
        If ActiveBranches.Contains(Branch.Global) Then Return True
        If Not ActiveBranches.Contains(Branch.Unclassified) Then Return False
        Using dbConnection As SQLiteConnection = Connection.GetConnection
            Return Branches.IsAllBranchesActive(dbConnection)
        End Using
    End Function

    Public Shared Function IsAllBranchesActive(connection As SQLiteConnection) As Boolean
        If ActiveBranches.Contains(Branch.Global) Then Return True
        If Not ActiveBranches.Contains(Branch.Unclassified) Then Return False
        ' Example: branches A and B. Active [Unclassified, A, B] gives True, and [Unclassified, A]
        ' gives False.
        Return (GetAllBranches(connection, True).All(Function(x) ActiveBranches.Contains(x)))
    End Function

    Public Shared Function IsAssignedToActiveBranches(ByRef connection As SQLiteConnection, customer As Customer) As Boolean
        ' The typed overloads check IsInitialized themselves before mapping the entity. While
        ' branching is off, every record counts as assigned.
        If Not IsInitialized Then Return True
        Return IsAssignedToActiveBranches(connection, Branch.RecordType.CUSTOMERS, If(customer Is Nothing, Guid.Empty, customer.ID))
    End Function

    Public Shared Function IsAssignedToActiveBranches(ByRef connection As SQLiteConnection, order As Order) As Boolean
        If Not IsInitialized Then Return True
        Return IsAssignedToActiveBranches(connection, Branch.RecordType.TRACKING, If(order Is Nothing, Guid.Empty, order.ID))
    End Function

    Public Shared Function IsAssignedToActiveBranches(ByRef connection As SQLiteConnection, location As Destination) As Boolean
        If Not IsInitialized Then Return True
        Return IsAssignedToActiveBranches(connection, Branch.RecordType.DESTINATIONS, If(location Is Nothing, Guid.Empty, location.ID))
    End Function

    Public Shared Function IsAssignedToActiveBranches(ByRef connection As SQLiteConnection, user As User) As Boolean
        If Not IsInitialized Then Return True
        Return IsAssignedToActiveBranches(connection, Branch.RecordType.USERS, If(user Is Nothing, Guid.Empty, user.ID))
    End Function

    Public Shared Function IsAssignedToActiveBranches(ByRef connection As SQLiteConnection, vehicle As Vehicle) As Boolean
        If Not IsInitialized Then Return True
        Return IsAssignedToActiveBranches(connection, Branch.RecordType.VEHICLES, If(vehicle Is Nothing, Guid.Empty, vehicle.ID))
    End Function

    Public Shared Function IsAssignedToActiveBranches(ByRef connection As SQLiteConnection, recordType As Branch.RecordType, recordID As Guid) As Boolean
        If Not IsInitialized Then Return True
        ' Each branch is checked through the overload that opens its own connection, so the
        ' connection passed in is not used, and each active branch costs one query.
        Return ActiveBranches.Any(Function(x) IsAssignedToBranch(recordType, recordID, x.ID))
    End Function

    ''' <summary>
    ''' Answers from the unified set only, so it reflects the last RefreshRecordCaches. LinkRecord
    ''' and UnlinkRecord adjust per-branch sets but not this set.
    ''' </summary>
    Public Shared Function IsAssignedToBranch(recordType As Branch.RecordType, recordID As Guid) As Boolean
        If Not IsInitialized Then Return True
        ' None or an empty ID is never assigned. This is tested after the off-mode check, which
        ' answers True first.
        If recordType = Branch.RecordType.None OrElse recordID = Nothing Then Return False
        Return UnifiedRecordCache(recordType).Contains(recordID)
    End Function

    Public Shared Function IsAssignedToBranch(recordType As Branch.RecordType, recordID As Guid, branchID As Guid) As Boolean
        If Not IsInitialized Then Return True
        Using dbConnection = Connection.GetConnection
            Return IsAssignedToBranch(dbConnection, recordType, recordID, branchID)
        End Using
    End Function

    Public Shared Function IsAssignedToBranch(ByRef connection As SQLiteConnection, recordType As Branch.RecordType, recordID As Guid, branchID As Guid) As Boolean
        If Not IsInitialized Then Return True
        If recordType = Branch.RecordType.None OrElse recordID = Nothing Then Return False
        ' An empty branch ID asks whether the record is unassigned, that is, whether
        ' GetAssignedBranches falls back to Unclassified.
        If branchID = Nothing Then Return GetAssignedBranches(connection, recordType, recordID).Contains(Branch.Unclassified)
        Dim linkingTable = LinkingTableNames(recordType)
        Dim linkingTableIDColumnName = LinkingTableColumnNames(recordType)
        ' Looks for the newest live link between this record and this branch, and any row means
        ' assigned. The parameter is named after the ID column, for example @CustomerID.
        Using cmd As New SQLiteCommand(String.Format("SELECT ID FROM {0} WHERE (BranchID = @BranchID) AND ({1} = @{2}) AND (Archived = 0 OR Archived IS NULL) ORDER BY CreationDate DESC LIMIT 1", LinkingTableNames(recordType), linkingTableIDColumnName, linkingTableIDColumnName), connection)
            cmd.Parameters.AddWithValue("@BranchID", branchID)
            cmd.Parameters.AddWithValue(String.Format("@{0}", linkingTableIDColumnName), recordID)
            Using dataReader = cmd.ExecuteReader()
                Return dataReader.Read()
            End Using
        End Using
    End Function

    Public Shared Function IsBranchAssignedToRecords(branchID As Guid) As Boolean
        Using dbConnection = Connection.GetConnection()
            Return IsBranchAssignedToRecords(dbConnection, branchID)
        End Using
    End Function

    ''' <summary>
    ''' Builds, for each non-archived branch other than Unclassified, one (kind, count) pair per
    ''' kind that has a linking table. A count includes only live links whose record row is also
    ''' live.
    ''' </summary>
    Public Shared Function GetBranchRecordCounts() As Dictionary(Of Guid, List(Of Tuple(Of Branch.RecordType, Integer)))
        Dim result As New Dictionary(Of Guid, List(Of Tuple(Of Branch.RecordType, Integer)))
        Using dbConnection = Connection.GetConnection()
            Using cmd = dbConnection.CreateCommand()
                ' One command and one parameter object are reused. Only the command text and the
                ' parameter value change per query.
                Dim branchIDParameter As SQLiteParameter = cmd.Parameters.Add("@BranchID", DbType.Guid)
                For Each branchItem In GetAllBranches(dbConnection, False)
                    result.Add(branchItem.ID, New List(Of Tuple(Of Branch.RecordType, Integer)))
                    ' Enum values without a linking table, such as None, get no entry.
                    For Each recordType As Branch.RecordType In [System].Enum.GetValues(GetType(Branch.RecordType))
                        If LinkingTableNames.ContainsKey(recordType) Then
                            ' DISTINCT applies to the single count row, so the number is the count
                            ' of matching link rows. A record with two live links to the same
                            ' branch counts twice.
                            cmd.CommandText = String.Format("
                                SELECT DISTINCT COUNT(*) 
                                FROM {0} 
                                INNER JOIN {1} ON {2}.ID = {3}.{4} 
                                WHERE BranchID = @BranchID 
                                AND ({5}.Archived = 0 OR {6}.Archived IS NULL) 
                                AND ({7}.Archived = 0 OR {8}.Archived IS NULL)",
                                LinkingTableNames(recordType), TableNames(recordType), TableNames(recordType), LinkingTableNames(recordType), LinkingTableColumnNames(recordType), TableNames(recordType), TableNames(recordType), LinkingTableNames(recordType), LinkingTableNames(recordType))
                            branchIDParameter.Value = branchItem.ID
                            ' COUNT comes back from SQLite as a 64-bit integer, so it is narrowed
                            ' with CInt.
                            result(branchItem.ID).Add(New Tuple(Of Branch.RecordType, Integer)(recordType, CInt(cmd.ExecuteScalar())))
                        End If
                    Next
                Next
            End Using
        End Using
        Return result
    End Function

    Public Shared Function IsBranchAssignedToRecords(recordType As Branch.RecordType, branchID As Guid) As Boolean
        Using dbConnection = Connection.GetConnection()
            Return IsBranchAssignedToRecords(dbConnection, recordType, branchID)
        End Using
    End Function

    Public Shared Function IsBranchAssignedToRecords(ByRef connection As SQLiteConnection, branchID As Guid) As Boolean
        ' Stops at the first kind with a live assignment. None is skipped because it has no
        ' tables.
        For Each recordType As Branch.RecordType In [System].Enum.GetValues(GetType(Branch.RecordType))
            If recordType = Branch.RecordType.None Then Continue For
            If IsBranchAssignedToRecords(connection, recordType, branchID) Then Return True
        Next
        Return False
    End Function

    Public Shared Function IsBranchAssignedToRecords(ByRef connection As SQLiteConnection, recordType As Branch.RecordType, branchID As Guid) As Boolean
        ' Same join as GetBranchRecordCounts: the link row and the record row must both be
        ' unarchived for a match.
        Using cmd As New SQLiteCommand(String.Format("
                SELECT DISTINCT COUNT(*) 
                FROM {0} 
                INNER JOIN {1} ON {2}.ID = {3}.{4} 
                WHERE BranchID = @BranchID 
                AND ({5}.Archived = 0 OR {6}.Archived IS NULL) 
                AND ({7}.Archived = 0 OR {8}.Archived IS NULL)",
                LinkingTableNames(recordType), TableNames(recordType), TableNames(recordType), LinkingTableNames(recordType), LinkingTableColumnNames(recordType), TableNames(recordType), TableNames(recordType), LinkingTableNames(recordType), LinkingTableNames(recordType)), connection)
            cmd.Parameters.AddWithValue("@BranchID", branchID)
            Return CInt(cmd.ExecuteScalar()) > 0
        End Using
    End Function

    Private Shared Function GetSQLParameterName(branch As Branch) As String
        ' The name is positional, so the branch at index 1 of ActiveBranches becomes @BranchID1.
        ' AppendSQLParameters and GetSQLCommandTextWhere both rely on it, so the active list must
        ' not change between building the text and binding the values.
        Return "@BranchID" & ActiveBranches.IndexOf(branch)
    End Function

    Public Shared Sub AppendSQLParameters(ByRef cmd As SQLiteCommand)
        ' Adds nothing while off or in Global mode, matching the empty fragments. In all-active
        ' mode the values are still added even though the WHERE fragment is empty.
        If Not IsInitialized OrElse IsGlobalBranchActive Then Exit Sub
        For Each activeBranch In ActiveBranches
            If activeBranch.IsUnclassified Then
                ' Unclassified is bound to DBNull. The WHERE text does not use this name and
                ' matches unlinked rows with IS NULL instead.
                cmd.Parameters.AddWithValue(GetSQLParameterName(activeBranch), DBNull.Value)
            Else : cmd.Parameters.AddWithValue(GetSQLParameterName(activeBranch), activeBranch.ID)
            End If
        Next
    End Sub

    Public Shared Function GetSQLCommandTextJoin(recordType As Branch.RecordType) As String
        Dim sql As New StringBuilder
        ' Empty unless branching is on. The WHERE fragment refers to the link table joined here,
        ' so the two fragments belong together.
        If IsInitialized Then
            If IsGlobalBranchActive OrElse IsAllBranchesActive() = True Then Return String.Empty 'No cache used for Global Branch or when All Branches are active.
            Dim table = TableNames(recordType)
            Dim linkTable = LinkingTableNames(recordType)
            Dim linkTableIDColumn = LinkingTableColumnNames(recordType)
            ' Example for CUSTOMERS: "LEFT JOIN CustomersBranchesLink ON Customers.ID =
            ' CustomersBranchesLink.CustomerID ". LEFT keeps records that have no link, so the
            ' Unclassified condition can match them.
            sql.AppendFormat("LEFT JOIN {0} ON {1}.ID = {2}.{3} ", linkTable, table, linkTable, linkTableIDColumn)
        End If
        Return sql.ToString
    End Function

    Public Shared Function GetSQLCommandTextWhere(recordType As Branch.RecordType) As String
        Dim sql As New StringBuilder
        If IsInitialized Then
            If IsGlobalBranchActive OrElse IsAllBranchesActive() = True Then Return String.Empty 'No cache used for Global Branch or when All Branches are active.
            ' The null-conditional comparison is not True when the list is Nothing, which gives an
            ' empty fragment.
            If ActiveBranches?.Count > 0 Then
                Dim table = TableNames(recordType)
                Dim linkTable = LinkingTableNames(recordType)
                Dim linkTableIDColumn = LinkingTableColumnNames(recordType)
                sql.Append("(")
                For Each activeBranch In ActiveBranches
                    ' With Unclassified active, every real-branch term is followed by OR and the
                    ' Unclassified test closes the group. Otherwise OR goes only between terms.
                    If IsUnclassifiedBranchActive Then
                        If activeBranch.IsUnclassified Then Continue For
                        sql.AppendFormat("{0}.BranchID = {1}", linkTable, GetSQLParameterName(activeBranch))
                        sql.Append(" OR ")
                    Else : sql.AppendFormat("{0}.BranchID = {1}", linkTable, GetSQLParameterName(activeBranch))
                        If Not activeBranch Is ActiveBranches.Last Then sql.Append(" OR ")
                    End If
                Next
                ' Example for CUSTOMERS with active [Unclassified, A]:
                ' "(CustomersBranchesLink.BranchID = @BranchID1 OR (CustomersBranchesLink.BranchID
                ' IS NULL OR CustomersBranchesLink.Archived = 1)) ". With [A, B] it is
                ' "(CustomersBranchesLink.BranchID = @BranchID0 OR CustomersBranchesLink.BranchID
                ' = @BranchID1) ".
                If IsUnclassifiedBranchActive Then
                    sql.AppendFormat("({0}.BranchID IS NULL OR {0}.Archived = 1)", linkTable, linkTable)
                End If
                sql.Append(") ")
            End If
        End If
        Return sql.ToString
    End Function

    Public Shared Function GetAssignedRecordIDs(recordType As Branch.RecordType) As HashSet(Of Guid)
        If recordType = Branch.RecordType.None Then Return New HashSet(Of Guid)
        Dim assignedToAnyBranch As New HashSet(Of Guid)
        If IsInitialized Then
            ' Union of the per-branch cached sets of the active branches. The result is empty
            ' while branching is off and in Global mode, whose caches stay empty.
            For Each activeBranch In ActiveBranches
                assignedToAnyBranch.UnionWith(GetAssignedRecordIDs(recordType, activeBranch.ID))
            Next
        End If
        Return assignedToAnyBranch
    End Function

    Public Shared Function GetAssignedRecordIDs(recordType As Branch.RecordType, branchID As Guid) As HashSet(Of Guid)
        ' Returns the cached set itself, not a copy, when one exists for the branch.
        If recordType = Branch.RecordType.None OrElse Not BranchRecordCache(recordType).ContainsKey(branchID) Then Return New HashSet(Of Guid)
        Return BranchRecordCache(recordType)(branchID)
    End Function

    Public Shared Function SelectAssignedRecordIDs(recordType As Branch.RecordType, list As IEnumerable(Of Guid)) As HashSet(Of Guid)
        If list Is Nothing Then Return New HashSet(Of Guid)
        ' Example: with branching on and the unified set {1,2}, input [2,3,2] yields {2}. In
        ' pass-through modes the result is a set built from the input, so duplicates collapse.
        If Not IsInitialized OrElse IsGlobalBranchActive OrElse recordType = Branch.RecordType.None Then Return New HashSet(Of Guid)(list) ' No filtering used for Global & Disabled branch modes.
        Dim recordIDsFound As New HashSet(Of Guid)
        Dim unifiedCache As HashSet(Of Guid) = GetUnifiedRecordCache(recordType)
        For Each recordID In list
            If unifiedCache.Contains(recordID) Then recordIDsFound.Add(recordID)
        Next
        Return recordIDsFound
    End Function

    Public Shared Function SelectAssignedRecords(Of T As IBranchable)(recordType As Branch.RecordType, list As IEnumerable(Of T)) As List(Of T)
        If list Is Nothing Then Return New List(Of T)
        ' Pass-through keeps the list order and any null entries. When filtering, with the unified
        ' set {1,2}, records with IDs 2 and 3 yield only the one with ID 2.
        If Not IsInitialized OrElse IsGlobalBranchActive OrElse recordType = Branch.RecordType.None Then Return New List(Of T)(list) ' No filtering used for Global, Disabled or Unassigned branch modes.
        Dim recordsFound As New List(Of T)
        Dim unifiedCache As HashSet(Of Guid) = GetUnifiedRecordCache(recordType)
        For Each record As T In list
            If record Is Nothing Then Continue For
            If unifiedCache.Contains(record.ID) Then recordsFound.Add(record)
        Next
        Return recordsFound
    End Function

    ''' <summary>
    ''' Like the DataSet overload, a record survives when any active branch holds it, so it is
    ''' removed only when the unified cache lacks it. Nothing is removed while no active branch is
    ''' cached.
    ''' </summary>
    Public Shared Sub RemoveInvalidRecords(Of T As IBranchable)(recordType As Branch.RecordType, ByRef list As List(Of T))
        If list Is Nothing OrElse recordType = Branch.RecordType.None Then Exit Sub 'No filtering used.
        Dim invalidRecords As New List(Of T)
        If IsInitialized AndAlso IsGlobalBranchActive <> True Then
            ' Example: active A and B with no cached set for this kind leaves the list untouched.
            If ActiveBranches.Any(Function(x) BranchRecordCache(recordType).ContainsKey(x.ID)) Then
                Dim unifiedCache As HashSet(Of Guid) = GetUnifiedRecordCache(recordType)
                For Each rec In list
                    If rec Is Nothing Then Continue For
                    If Not unifiedCache.Contains(rec.ID) Then
                        invalidRecords.Add(rec)
                    End If
                Next
            End If
            ' Removal waits until the scan ends, because a list cannot change while it is being
            ' enumerated.
            For Each record In invalidRecords
                list.Remove(record)
            Next
        End If
    End Sub

    Public Shared Sub RemoveInvalidRecords(recordType As Branch.RecordType, ByRef dataSet As DataSet)
        ' Only the first table of the DataSet is filtered.
        If dataSet Is Nothing OrElse dataSet.Tables.Count = 0 OrElse recordType = Branch.RecordType.None Then Exit Sub 'No filtering used.
        If IsInitialized AndAlso IsGlobalBranchActive <> True Then
            Dim invalidRecords As New List(Of DataRow)
            ' Unlike the list overload, this does not check that any active branch was cached, so
            ' an empty unified set removes every row that has an ID.
            Dim unifiedCache As HashSet(Of Guid) = GetUnifiedRecordCache(recordType)
            For Each record As DataRow In dataSet.Tables(0).Rows
                Dim recordID = record.GetGuidOrDefault("ID")
                ' Rows whose ID is missing or empty are kept.
                If recordID <> Nothing Then
                    If Not unifiedCache.Contains(recordID) AndAlso Not invalidRecords.Contains(record) Then invalidRecords.Add(record)
                End If
            Next
            For Each row In invalidRecords
                ' Rows already marked Deleted are left in the table.
                If Not row.RowState = DataRowState.Deleted Then dataSet.Tables(0).Rows.Remove(row)
            Next
        End If
    End Sub

    Public Shared Sub CreateBranch(branch As Branch)
        ' Ignored for Nothing or an empty ID. The caller supplies the new branch's ID.
        If branch Is Nothing OrElse branch.ID = Nothing Then Exit Sub
        Using dbConnection = Connection.GetConnection()
            Using cmd As New SQLiteCommand(SQL_INSERT, dbConnection)
                cmd.Parameters.AddWithValue("@ID", branch.ID)
                cmd.Parameters.AddWithValue("@Name", branch.Name)
                cmd.Parameters.AddWithValue("@Color", ColorTranslator.ToHtml(branch.Color))
                cmd.Parameters.AddWithValue("@CreationDate", DateTime.UtcNow)
                cmd.Parameters.AddWithValue("@LastModified", DateTime.UtcNow)
                ' The event fires only if a row was inserted, and it carries the branch as read
                ' back.
                If cmd.ExecuteNonQuery > 0 Then
                    RaiseEvent BranchCreated(GetBranch(dbConnection, branch.ID))
                End If
            End Using
        End Using
    End Sub

    Public Shared Sub UpdateBranch(branch As Branch)
        If branch Is Nothing OrElse branch.ID = Nothing Then Exit Sub
        Using dbConnection = Connection.GetConnection()
            Using cmd As New SQLiteCommand(SQL_UPDATE, dbConnection)
                cmd.Parameters.AddWithValue("@ID", branch.ID)
                cmd.Parameters.AddWithValue("@Name", branch.Name)
                cmd.Parameters.AddWithValue("@Color", ColorTranslator.ToHtml(branch.Color))
                ' LastModified and LastModifiedBy are written as the object holds them, not
                ' stamped here.
                cmd.Parameters.AddWithValue("@LastModified", branch.LastModified)
                cmd.Parameters.AddWithValue("@LastModifiedBy", branch.LastModifiedBy)
                cmd.Parameters.AddWithValue("@Archived", branch.Archived)
                If cmd.ExecuteNonQuery > 0 Then
                    RaiseEvent BranchUpdated(GetBranch(dbConnection, branch.ID))
                End If
            End Using
        End Using
    End Sub

    Public Shared Function GetBranchID(recordType As Branch.RecordType, recordID As Guid) As Guid
        Using dbConnection = Connection.GetConnection()
            Return GetBranchID(dbConnection, recordType, recordID)
        End Using
    End Function

    Public Shared Function GetBranchID(ByRef connection As SQLiteConnection, recordType As Branch.RecordType, recordID As Guid) As Guid
        ' Returns Guid.Empty for None, an empty record ID, or no live link. With several live
        ' links, the newest by CreationDate wins.
        If recordType = Branch.RecordType.None OrElse recordID = Nothing Then Return Nothing
        Dim linkingTableIDColumnName As String = LinkingTableColumnNames(recordType)
        Using cmd As New SQLiteCommand(String.Format("SELECT BranchID FROM {0} WHERE ({1} = @{2}) AND (Archived IS NULL OR Archived = 0) ORDER BY CreationDate DESC LIMIT 1", LinkingTableNames(recordType), linkingTableIDColumnName, linkingTableIDColumnName), connection)
            cmd.Parameters.AddWithValue(String.Format("@{0}", linkingTableIDColumnName), recordID)
            Using dataReader = cmd.ExecuteReader()
                If dataReader.Read Then Return dataReader.GetGuidOrDefault("BranchID")
            End Using
        End Using
        Return Nothing
    End Function

    Public Shared Function GetLinkID(recordType As Branch.RecordType, branchID As Guid, recordID As Guid) As Guid
        Using dbConnection = Connection.GetConnection()
            Return GetLinkID(dbConnection, recordType, branchID, recordID)
        End Using
    End Function

    Public Shared Function GetLinkID(ByRef connection As SQLiteConnection, recordType As Branch.RecordType, branchID As Guid, recordID As Guid) As Guid
        If recordType = Branch.RecordType.None OrElse branchID = Nothing OrElse recordID = Nothing Then Return Nothing
        Dim linkingTableIDColumnName As String = LinkingTableColumnNames(recordType)
        ' No Archived filter here, so archived links are found too. This lets LinkRecord revive
        ' the newest existing link instead of inserting another.
        Using cmd As New SQLiteCommand(String.Format("SELECT ID FROM {0} WHERE (BranchID = @BranchID) AND ({1} = @{2}) ORDER BY CreationDate DESC LIMIT 1", LinkingTableNames(recordType), linkingTableIDColumnName, linkingTableIDColumnName), connection)
            cmd.Parameters.AddWithValue("@BranchID", branchID)
            cmd.Parameters.AddWithValue(String.Format("@{0}", linkingTableIDColumnName), recordID)
            Using dataReader = cmd.ExecuteReader()
                If dataReader.Read Then Return dataReader.GetGuidOrDefault("ID")
            End Using
        End Using
        Return Nothing
    End Function

    Friend Shared Function GetAllBranchRecordIDs(ByRef connection As SQLiteConnection, recordType As Branch.RecordType, branchID As Guid) As List(Of Guid)
        If recordType = Branch.RecordType.None OrElse branchID = Nothing Then Return New List(Of Guid)
        Dim result As New List(Of Guid)
        ' Only the link rows are tested for Archived here, not the record rows.
        Using cmd As New SQLiteCommand(String.Format("SELECT {0} FROM {1} WHERE (BranchID = @BranchID) AND (Archived = 0 OR Archived IS NULL)", LinkingTableColumnNames(recordType), LinkingTableNames(recordType)), connection)
            cmd.Parameters.AddWithValue("@BranchID", branchID)
            Using dataReader = cmd.ExecuteReader()
                While dataReader.Read
                    result.Add(dataReader.GetGuidOrDefault(0))
                End While
            End Using
        End Using
        Return result
    End Function

    Friend Shared Function GetAllDefaultBranchRecordIDs(ByRef connection As SQLiteConnection, recordType As Branch.RecordType) As List(Of Guid)
        If recordType = Branch.RecordType.None Then Return New List(Of Guid)
        Dim result As New List(Of Guid)
        ' Selects records with no live link to any branch other than Global, so a record linked
        ' only to Global, or only by archived links, counts as unclassified.
        Using cmd As New SQLiteCommand(String.Format("SELECT ID FROM {0} WHERE ID NOT IN (SELECT {1} FROM {2} WHERE (BranchID <> @GlobalBranchID) AND (Archived = 0 OR Archived IS NULL))", TableNames(recordType), LinkingTableColumnNames(recordType), LinkingTableNames(recordType)), connection)
            cmd.Parameters.AddWithValueSafe("@GlobalBranchID", Branch.Global.ID)
            Using dataReader = cmd.ExecuteReader()
                While dataReader.Read
                    result.Add(dataReader.GetGuidOrDefault(0))
                End While
            End Using
        End Using
        Return result
    End Function

    Public Shared Sub DeleteBranch(branch As Branch)
        If branch Is Nothing Then Exit Sub
        DeleteBranch(branch.ID)
    End Sub

    Public Shared Sub DeleteBranch(branchID As Guid)
        If branchID = Nothing Then Exit Sub
        Using dbConnection = Connection.GetConnection()
            Using cmd As New SQLiteCommand(SQL_DELETE, dbConnection)
                cmd.Parameters.AddWithValue("@ID", branchID)
                If cmd.ExecuteNonQuery > 0 Then
                    RaiseEvent BranchDeleted(GetBranch(dbConnection, branchID))
                End If
            End Using
        End Using
    End Sub

    Private Shared Sub LinkRecord(ByRef connection As SQLiteConnection, recordType As Branch.RecordType, branchID As Guid, recordID As Guid, Optional ByRef transaction As SQLiteTransaction = Nothing)
        ' Global is never stored as a link. Its visibility comes from the mode, not from rows.
        If recordType = Branch.RecordType.None OrElse branchID = Nothing OrElse recordID = Nothing OrElse branchID = Branch.Global.ID Then Exit Sub 'Not used.
        ' Reuses the newest link row for this pair, archived or not, so repeated assign and
        ' unassign cycles do not add rows.
        Dim linkID As Guid = GetLinkID(connection, recordType, branchID, recordID)
        Dim linkTable As String = LinkingTableNames(recordType)
        Dim linkTableIDColumnName As String = LinkingTableColumnNames(recordType)
        If linkID = Nothing Then
            ' Archived is not written on insert, and the readers in this class treat a NULL
            ' Archived as live.
            Using cmd As New SQLiteCommand(String.Format("INSERT INTO {0} (ID, BranchID, {1}, LastModified, ClientChanged) VALUES (@ID, @BranchID, @{2}, @LastModified, 1)", LinkingTableNames(recordType), linkTableIDColumnName, linkTableIDColumnName), connection, transaction)
                cmd.Parameters.AddWithValue("@ID", Guid.NewGuid)
                cmd.Parameters.AddWithValue("@BranchID", branchID)
                cmd.Parameters.AddWithValue(String.Format("@{0}", linkTableIDColumnName), recordID)
                cmd.Parameters.AddWithValue("@LastModified", DateTime.UtcNow)
                If cmd.ExecuteNonQuery > 0 Then
                    ' After a successful write, the cached set of an active, already cached branch
                    ' gets the record ID. The unified set is not touched, so the record-only
                    ' IsAssignedToBranch sees the change after the next refresh.
                    If IsInitialized Then
                        If ActiveBranches.Select(Function(x) x.ID).Contains(branchID) Then ' If the branch is active.
                            If BranchRecordCache(recordType).ContainsKey(branchID) Then
                                If Not BranchRecordCache(recordType).Contains(recordID) Then
                                    GetBranchRecordCache(recordType, branchID).Add(recordID)
                                End If
                            End If
                        End If
                    End If
                End If
            End Using
        Else
            ' Clears Archived on the existing link, reviving it if it was archived or refreshing
            ' its timestamp if it was live.
            Using cmd As New SQLiteCommand(String.Format("UPDATE {0} SET LastModified = @LastModified, ClientChanged = 1, Archived = 0 WHERE ID = @ID", LinkingTableNames(recordType)), connection, transaction)
                cmd.Parameters.AddWithValue("@ID", linkID)
                cmd.Parameters.AddWithValue("@LastModified", DateTime.UtcNow)
                If cmd.ExecuteNonQuery > 0 Then
                    If IsInitialized Then
                        If ActiveBranches.Select(Function(x) x.ID).Contains(branchID) Then ' If the branch is active.
                            If BranchRecordCache(recordType).ContainsKey(branchID) Then
                                If Not BranchRecordCache(recordType).Contains(recordID) Then
                                    GetBranchRecordCache(recordType, branchID).Add(recordID)
                                End If
                            End If
                        End If
                    End If
                End If
            End Using
        End If
    End Sub

    Private Shared Sub UnlinkRecord(ByRef connection As SQLiteConnection, recordType As Branch.RecordType, branchID As Guid, recordID As Guid, Optional ByRef transaction As SQLiteTransaction = Nothing)
        If recordType = Branch.RecordType.None OrElse branchID = Nothing OrElse recordID = Nothing Then Exit Sub 'Not used.
        ' Archives only the newest link for this pair. Nothing happens when no link exists.
        Dim linkID As Guid = GetLinkID(connection, recordType, branchID, recordID)
        Dim linkTable As String = LinkingTableNames(recordType)
        Dim linkTableIDColumnName As String = LinkingTableColumnNames(recordType)
        If Not linkID = Nothing Then
            Using cmd As New SQLiteCommand(String.Format("UPDATE {0} SET LastModified = @LastModified, ClientChanged = 1, Archived = 1 WHERE ID = @ID", linkTable), connection, transaction)
                cmd.Parameters.AddWithValue("@ID", linkID)
                cmd.Parameters.AddWithValue("@LastModified", DateTime.UtcNow)
                ' The cached set is updated only when the update hit a row and the branch is
                ' active.
                If If(cmd.ExecuteNonQuery > 0, ActiveBranches.Select(Function(x) x.ID).Contains(branchID), False) Then ' If the branch is active.
                    GetBranchRecordCache(recordType, branchID).Remove(recordID)
                End If
            End Using
        End If
    End Sub

    Private Shared Sub UnlinkRecordFromAll(ByRef connection As SQLiteConnection, recordType As Branch.RecordType, recordID As Guid, Optional ByRef transaction As SQLiteTransaction = Nothing)
        If recordType = Branch.RecordType.None OrElse recordID = Nothing Then Exit Sub 'Not used.
        Dim linkTable As String = LinkingTableNames(recordType)
        Dim linkTableIDColumnName As String = LinkingTableColumnNames(recordType)
        ' Archives every link of this record in one statement, whatever the branch.
        Using cmd As New SQLiteCommand(String.Format("UPDATE {0} SET LastModified = @LastModified, ClientChanged = 1, Archived = 1 WHERE {1} = @{2}", linkTable, linkTableIDColumnName, linkTableIDColumnName), connection, transaction)
            cmd.Parameters.AddWithValue(String.Format("@{0}", linkTableIDColumnName), recordID)
            cmd.Parameters.AddWithValue("@LastModified", DateTime.UtcNow)
            If cmd.ExecuteNonQuery > 0 Then ' Update all branch records
                ' Removes the ID from each live branch's cached set, and the null-conditional
                ' skips branches that have none, such as inactive ones. Unclassified's set is not
                ' visited, since GetAllBranches(False) leaves it out.
                For Each branchItem In GetAllBranches(False)
                    GetBranchRecordCache(recordType, branchItem.ID)?.Remove(recordID)
                Next
            End If
        End Using
    End Sub

End Class
