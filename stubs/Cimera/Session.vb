' Stand-in for the host program's session and its server (not the real client): an in-memory
' item store loaded from the data file that Settings names, and the session calls the plug-ins
' make on it. See README.md for the data file's format and the settings.
Imports System.Text.RegularExpressions
Imports System.Xml.Linq

Namespace Cimera.Common

    ''' <summary>Where the stand-in reads its data and writes what the host writes.</summary>
    Public Module Settings
        ''' <summary>CIMERA_DATA, else sample-data.xml beside this assembly.</summary>
        Public Function DataFile() As String
            Dim configured As String = Environment.GetEnvironmentVariable("CIMERA_DATA")
            If configured <> "" Then Return configured
            Return Path.Combine(Path.GetDirectoryName(New Uri(GetType(Settings).Assembly.CodeBase).LocalPath), "sample-data.xml")
        End Function

        ''' <summary>CIMERA_OUTPUT, else cimera in the temp folder: reports, temp files, and the
        ''' mail pickup folder "mail".</summary>
        Public Function OutputFolder(Optional ByVal subFolder As String = "") As String
            Dim folder As String = Environment.GetEnvironmentVariable("CIMERA_OUTPUT")
            If folder = "" Then folder = Path.Combine(Path.GetTempPath(), "cimera")
            folder = Path.Combine(folder, subFolder)
            Directory.CreateDirectory(folder)
            Return folder
        End Function
    End Module

    Public Class ItemType
        Public Property ID As String
        Public Property Name As String
        Friend Parent As String
        Friend Versionable As Boolean
        Friend Statuses As New Strings
        Friend Fields As New Strings

        Public Function GetStatusesInLifecycle(ByVal cache As Cache) As StatusLifecycle
            Return New StatusLifecycle(Statuses, cache.Session)
        End Function
    End Class

    Public Class StatusLifecycle
        Private ReadOnly mStatuses As Strings
        Private ReadOnly mSession As CimeraSession

        Friend Sub New(ByVal statuses As Strings, ByVal session As CimeraSession)
            mStatuses = statuses
            mSession = session
        End Sub

        Public Function GetAllStatuses_FinalState(ByVal final As Boolean) As StatusSet
            Dim found As New StatusSet
            For Each id As String In mStatuses
                If mSession.FinalStatuses.Contains(id) = final Then found.StatusIDs.Add(id)
            Next
            Return found
        End Function
    End Class

    Public Class StatusSet
        Public ReadOnly Property StatusIDs As New Strings
    End Class

    Public Class TypeCollection
        Private ReadOnly mSession As CimeraSession

        Friend Sub New(ByVal session As CimeraSession)
            mSession = session
        End Sub

        Default Public ReadOnly Property Item(ByVal id As String) As ItemType
            Get
                Return mSession.Types(id)
            End Get
        End Property

        ''' <summary>The type and every type below it.</summary>
        Public Function GetDescendents(ByVal id As String) As KeyList
            Dim found As New KeyList(id)
            Dim index As Integer = 0
            While index < found.Count
                For Each child As ItemType In mSession.Types.Values
                    If child.Parent = found(index) Then found.AddIfNotPresent(child.ID)
                Next
                index += 1
            End While
            Return found
        End Function

        ''' <summary>The type and every type above it.</summary>
        Public Function GetAncestors(ByVal id As String) As KeyList
            Dim found As New KeyList(id)
            Dim current As ItemType = Nothing
            While mSession.Types.TryGetValue(found(found.Count - 1), current) AndAlso current.Parent <> ""
                found.Add(current.Parent)
            End While
            Return found
        End Function
    End Class

    ''' <summary>The host's cache of names: items, statuses, types and users by id.</summary>
    Public Class Cache
        Friend ReadOnly Session As CimeraSession
        Public ReadOnly Property CITypes As TypeCollection

        Friend Sub New(ByVal session As CimeraSession)
            Me.Session = session
            CITypes = New TypeCollection(session)
        End Sub

        Public Overloads Function ToString(ByVal id As String) As String
            If id Is Nothing Then Return ""
            If Session.Items.ContainsKey(id) Then Return Session.Items(id).CIName
            If Session.Types.ContainsKey(id) Then Return Session.Types(id).Name
            If Session.Names.ContainsKey(id) Then Return Session.Names(id)
            Return id
        End Function

        ''' <summary>Replaces each {id} in the text by that id's display name.</summary>
        Public Function ResolveObjectReferences(ByVal text As String) As String
            Return Regex.Replace(text, "\{([^{}]+)\}", Function(m) ToString(m.Groups(1).Value))
        End Function

        Public Function GetCimeraObject(ByVal id As String) As CimeraObject
            Dim found As CIObject = Nothing
            Session.Items.TryGetValue(id, found)
            Return found
        End Function
    End Class

    Friend Class StoredLink
        Public From, Key, [To] As String
    End Class

    ''' <summary>The session: queries, gets, creates, updates, links and mail on the store.</summary>
    Public Class CimeraSession
        Friend ReadOnly Items As New Dictionary(Of String, CIObject)
        Friend ReadOnly Types As New Dictionary(Of String, ItemType)
        Friend ReadOnly Names As New Dictionary(Of String, String)
        Friend ReadOnly FinalStatuses As New Strings
        Friend ReadOnly Labels As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Friend ReadOnly DateLabels As New Strings
        Friend ReadOnly Links As New List(Of StoredLink)
        Private mLastNumber As Integer
        Public ReadOnly Property Cache As Cache
        Public Property IsAdminMode As Boolean

        Private Shared ReadOnly SystemFields As String() = {"FLD:A$CIOBJID", "FLD:O$CITYPE", "FLD:A$CINAME", "FLD:O$CISTATUS", "FLD:O$CIOWNER", "FLD:A$CIDESCRIPTION", "FLD:A$CICREATED", "FLD:A$CIUPDATED"}
        Private Shared ReadOnly Attributes As String() = {"id", "type", "name", "status", "owner", "description", "created", "updated"}

        ''' <summary>Loads the data file (Settings.DataFile when none is given).</summary>
        Public Sub New(Optional ByVal dataFile As String = Nothing)
            Cache = New Cache(Me)
            Dim data As XElement = XElement.Load(If(dataFile, Settings.DataFile()))
            For Each e As XElement In data.Elements("status")
                Names(e.@id) = e.@name
                If e.@final = "true" Then FinalStatuses.Add(e.@id)
            Next
            For Each e As XElement In data.Elements("user")
                Names(e.@id) = e.@name
            Next
            For Each e As XElement In data.Elements("label")
                Labels(e.@name) = e.@key
                If e.@date = "true" Then DateLabels.Add(e.@name)
            Next
            For Each e As XElement In data.Elements("type")
                Types(e.@id) = New ItemType With {.ID = e.@id, .Name = e.@name, .Parent = If(e.@parent, ""),
                    .Versionable = e.@versionable = "true", .Statuses = New Strings(e.@statuses), .Fields = New Strings(e.@fields)}
            Next
            For Each e As XElement In data.Elements().Where(Function(x) x.Name = "item" OrElse x.Name = "stem" OrElse x.Name = "version")
                Dim ci As CIObject = NewItem(e.Name.LocalName, e.@type)
                For index As Integer = 0 To SystemFields.Length - 1
                    ci.Fields.Define(SystemFields(index), e.Attribute(Attributes(index))?.Value)
                Next
                For Each f As XElement In e.Elements("f")
                    ci.Fields.Define(f.@k, f.Value)
                Next
                ci.ObjectID = e.@id
                Items(ci.ObjectID) = ci
                mLastNumber = Math.Max(mLastNumber, CInt(Val(ci.ObjectID.Substring(ci.ObjectID.IndexOf(":"c) + 1))))
            Next
            For Each e As XElement In data.Elements("link")
                Links.Add(New StoredLink With {.From = e.@from, .Key = e.@key, .To = e.@to})
            Next
        End Sub

        ''' <summary>An item of the given kind (item, stem or version) with the fields of its type
        ''' and of the types above it.</summary>
        Private Function NewItem(ByVal kind As String, ByVal type As String) As CIObject
            Dim ci As CIObject
            Select Case kind
                Case "item" : ci = New NonVersionableCI
                Case "version" : ci = New CIVersion
                Case Else : ci = New CIObject
            End Select
            ci.Store = Me
            For Each field As String In SystemFields
                ci.Fields.Define(field)
            Next
            For Each typeId As String In Cache.CITypes.GetAncestors(type)
                If Types.ContainsKey(typeId) Then
                    For Each field As String In Types(typeId).Fields
                        ci.Fields.Define(field)
                    Next
                End If
            Next
            ci.Fields("FLD:O$CITYPE").Value = type
            Return ci
        End Function

        Friend Shared Function IsKind(ByVal objectType As CIObject.CIObjectType, ByVal ci As CIObject) As Boolean
            Return objectType = CIObject.CIObjectType.Live OrElse ci.Kind() = objectType
        End Function

        ''' <summary>The other ends of the item's links under the key; a key ending in :F follows
        ''' links from the item, :R links to it, :N or none either.</summary>
        Friend Function LinkTargets(ByVal id As String, ByVal key As String) As List(Of String)
            Dim direction As String = "N"
            If key Like "*:[FRNfrn]" Then
                direction = key.Substring(key.Length - 1).ToUpper()
                key = key.Substring(0, key.Length - 2)
            End If
            Dim found As New List(Of String)
            For Each link As StoredLink In Links.Where(Function(l) String.Equals(l.Key, key, StringComparison.OrdinalIgnoreCase))
                If direction <> "R" AndAlso link.From = id Then found.Add(link.To)
                If direction <> "F" AndAlso link.To = id Then found.Add(link.From)
            Next
            Return found
        End Function

        ''' <summary>Every link seen from both ends, as rows of a link query, filtered by its block.</summary>
        Friend Function LinkRows(ByVal query As CILinkQuery) As IEnumerable(Of Dictionary(Of String, String))
            Dim rows As New List(Of Dictionary(Of String, String))
            For Each link As StoredLink In Links
                rows.Add(LinkRow(link.From, link.Key, "F", link.To))
                rows.Add(LinkRow(link.To, link.Key, "R", link.From))
            Next
            Return rows.Where(Function(r) query.Block.Matches(Function(k) If(r.ContainsKey(k), r(k), ""), Me))
        End Function

        Private Shared Function LinkRow(ByVal id As String, ByVal key As String, ByVal direction As String, ByVal other As String) As Dictionary(Of String, String)
            Return New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {
                {"FLD:A$OLKObj1ID", id}, {"FLD:A$OLKVLKID", key}, {"FLD:A$OLKDir", direction}, {"FLD:A$OTHERID", other}}
        End Function

        Private Shared Function Prepare(ByRef err As ErrorInfo) As ErrorInfo
            If err Is Nothing Then err = New ErrorInfo
            Return err
        End Function

        ''' <summary>1 when neither the call nor its related queries found anything, else 0.</summary>
        Private Shared Function Found(ByVal results As LiveObjects, ByVal related As RelatedQueryParametersCollection, ByVal err As ErrorInfo) As Integer
            If results.Count = 0 AndAlso (related Is Nothing OrElse related.All(Function(e) e.RelatedQueryResults.Count = 0)) Then Return err.Fail(1, "No items were found")
            Return err.Fail(0, "")
        End Function

        Public Function Query(ByVal search As CIQuery, ByRef results As LiveObjects, ByRef err As ErrorInfo) As Integer
            Return Query(search, Nothing, results, Nothing, err)
        End Function

        Public Function Query(ByVal search As CIQuery, ByVal related As RelatedQueryParametersCollection, ByRef results As LiveObjects, ByVal unused As Object, ByRef err As ErrorInfo) As Integer
            Prepare(err)
            results = New LiveObjects
            For Each ci As CIObject In Items.Values
                If IsKind(search.ObjectType, ci) AndAlso (search.Block Is Nothing OrElse search.Block.Matches(Function(k) ci.Fields.Value(k), Me)) Then results.Add(ci)
            Next
            RunRelated(results, related)
            Return Found(results, related, err)
        End Function

        Public Function GetItems(ByVal search As CIQuery, ByVal related As RelatedQueryParametersCollection, ByRef results As LiveObjects, ByVal unused As Object, ByRef err As ErrorInfo) As Integer
            Return Query(search, related, results, unused, err)
        End Function

        Public Function GetItems(ByVal ids As KeyList, ByVal detail1 As ge_CIDetail, ByVal detail2 As ge_CIDetail, ByVal detail3 As ge_CIDetail, ByVal related As RelatedQueryParametersCollection, ByRef results As LiveObjects, ByVal unused As Object, ByRef err As ErrorInfo) As Integer
            Prepare(err)
            results = New LiveObjects
            For Each id As String In ids
                If Not Items.ContainsKey(id) Then Return err.Fail(8, "There is no item " & id)
                results.Add(Items(id))
            Next
            RunRelated(results, related)
            Return Found(results, related, err)
        End Function

        ''' <summary>Runs each related entry in turn; an entry that asks for it keeps the base
        ''' items out of the call's own results.</summary>
        Private Sub RunRelated(ByRef results As LiveObjects, ByVal related As RelatedQueryParametersCollection)
            If related Is Nothing Then Exit Sub
            For Each entry As RelatedQueryParameters In related
                entry.RelatedQueryResults = New LiveObjects
                Dim sources As LiveObjects = If(entry.FromName = "", results, related(entry.FromName).RelatedQueryResults)
                For Each source As LiveObject In sources
                    For Each key As String In entry.LinkKeys
                        For Each target As String In LinkTargets(source.ObjectID, key)
                            Dim ci As CIObject = Items(target)
                            If IsKind(entry.ObjectType, ci) AndAlso (entry.TypeKeys Is Nothing OrElse entry.TypeKeys.Contains(ci.CIType)) Then
                                entry.RelatedQueryResults.AddIfNotPresent(ci)
                            End If
                        Next
                    Next
                Next
            Next
            If related.Any(Function(e) e.BaseQueryResultsAreIntermediary_DoNotReturnResults) Then results = New LiveObjects
        End Sub

        Public Function GetCI(ByVal id As String, ByVal detail As ge_CIDetail, ByRef ci As CIObject, ByRef err As ErrorInfo) As Integer
            Prepare(err)
            If Not Items.TryGetValue(id, ci) Then Return err.Fail(8, "There is no item " & id)
            Return err.Fail(0, "")
        End Function

        Public Function GetCIForUpdate(ByVal id As String, ByRef ci As CIObject, ByRef err As ErrorInfo) As Integer
            Return GetCI(id, ge_CIDetail.None, ci, err)
        End Function

        ''' <summary>A new, not yet stored item of the type, in the first status of its lifecycle.</summary>
        Public Function GetNewCI(ByVal type As String, ByVal bucket As String, ByRef ci As CIObject, ByRef err As ErrorInfo) As Integer
            Prepare(err)
            If Not Types.ContainsKey(type) Then Return err.Fail(8, "There is no item type " & type)
            ci = NewItem(If(Types(type).Versionable, "version", "item"), type)
            If Types(type).Statuses.Count > 0 Then ci.Fields("FLD:O$CISTATUS").Value = Types(type).Statuses(0)
            ci.Fields("FLD:A$CICREATED").Value = Today.ToString("yyyy-MM-dd")
            Return err.Fail(0, "")
        End Function

        Public Function CreateCI(ByVal ci As CIObject, ByVal unused As Object, ByRef err As ErrorInfo) As Integer
            Prepare(err)
            mLastNumber += 1
            ci.ObjectID = If(TypeOf ci Is CIVersion, "CIV:", "CI:") & mLastNumber
            ci.Fields("FLD:A$CIOBJID").Value = ci.ObjectID
            Items(ci.ObjectID) = ci
            Console.WriteLine("Created {0} ({1}) '{2}'", ci.ObjectID, Cache.ToString(ci.CIType), ci.CIName)
            Return err.Fail(0, "")
        End Function

        Public Function UpdateCI(ByVal ci As CIObject, ByVal unused As Object, ByRef err As ErrorInfo) As Integer
            Prepare(err)
            If Not Items.ContainsKey(ci.ObjectID) Then Return err.Fail(8, "There is no item " & ci.ObjectID)
            Items(ci.ObjectID) = ci
            ci.Fields("FLD:A$CIUPDATED").Value = Today.ToString("yyyy-MM-dd")
            Console.WriteLine("Updated {0} '{1}': description '{2}'", ci.ObjectID, ci.CIName, ci.CIDescription)
            Return err.Fail(0, "")
        End Function

        ''' <summary>Adds a link from one item to another; False when it is there already.</summary>
        Friend Function AddLink(ByVal fromId As String, ByVal key As String, ByVal toId As String) As Boolean
            If Links.Any(Function(l) l.From = fromId AndAlso l.To = toId AndAlso String.Equals(l.Key, key, StringComparison.OrdinalIgnoreCase)) Then Return False
            Links.Add(New StoredLink With {.From = fromId, .Key = key, .To = toId})
            Console.WriteLine("Linked {0} -> {1} by {2}", fromId, toId, key)
            Return True
        End Function

        ''' <summary>Sends the message through System.Net.Mail into the pickup folder: one .eml file
        ''' a message.</summary>
        Public Function EmailCustomRequest(ByVal message As CimeraMailMessage, ByRef err As ErrorInfo) As Integer
            Prepare(err)
            Try
                Using mail As New System.Net.Mail.MailMessage(message.From, message.To, message.Subject, message.Body)
                    mail.IsBodyHtml = message.BodyFormat = System.Web.Mail.MailFormat.Html
                    Dim client As New System.Net.Mail.SmtpClient With {
                        .DeliveryMethod = System.Net.Mail.SmtpDeliveryMethod.SpecifiedPickupDirectory,
                        .PickupDirectoryLocation = Settings.OutputFolder("mail")}
                    client.Send(mail)
                End Using
            Catch ex As Exception
                Return err.Fail(8, "The email could not be sent: " & ex.Message)
            End Try
            Console.WriteLine("Mailed '{0}' to {1}", message.Subject, message.To)
            Return err.Fail(0, "")
        End Function
    End Class

End Namespace
