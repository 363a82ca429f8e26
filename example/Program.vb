' The client's part, for trying the plug-ins: lists the plug-in classes of CylaTo.dll, or loads
' the sample data, makes the selection, asks IsSupporting, calls Execute and keeps the windows'
' loop running until the last window closes.
Module Program

    Function Main(ByVal args As String()) As Integer
        ' -f calls Execute even when IsSupporting says False, for the plug-ins the host hides.
        Dim force As Boolean = args.Length > 0 AndAlso args(0) = "-f"
        ' Dropping the flag leaves args(0) as the class name and any later arguments as item ids,
        ' so "-f" is recognised only in first position.
        If force Then args = args.Skip(1).ToArray()
        ' Only concrete types that derive from CimeraPlugIn and sit in the same assembly as
        ' CylaTo.QueryFunctions are candidates. They are sorted by name, so the listing comes out
        ' alphabetically.
        Dim plugins = GetType(CylaTo.QueryFunctions).Assembly.GetTypes().Where(Function(t) GetType(CimeraPlugIn).IsAssignableFrom(t) AndAlso Not t.IsAbstract).OrderBy(Function(t) t.Name)
        If args.Length = 0 Then
            For Each candidate As Type In plugins
                ' Each candidate needs a constructor without arguments; if any class lacks one,
                ' the listing stops with an exception.
                Dim instance As Object = Activator.CreateInstance(candidate)
                Dim menu As CylaTotandard = TryCast(instance, CylaTotandard)
                ' GetDescription is late bound on Object. Classes that are not CylaTotandard show
                ' blank Category and ToolTip columns, because the null-conditional gives Nothing
                ' and If turns that into "".
                Console.WriteLine("{0,-50} {1,-41} {2,-22} {3} | {4}", candidate.Name, candidate.BaseType.Name, If(menu?.Category, ""), instance.GetDescription(), If(menu?.ToolTipText(), ""))
            Next
            Return 0
        End If

        ' The name must match exactly, case included.
        Dim chosen As Type = plugins.FirstOrDefault(Function(t) t.Name = args(0))
        If chosen Is Nothing Then
            Console.Error.WriteLine("There is no plug-in class " & args(0))
            Return 2
        End If
        gzSession = New CimeraSession()
        ' Ids are resolved in argument order. Branches that use items(0) throw when no id follows
        ' the class name.
        Dim items = args.Skip(1).Select(Function(id) gzSession.Cache.GetCimeraObject(id)).ToList()
        Dim plugIn As Object = Activator.CreateInstance(chosen)
        Dim user As New User, privileges As New MemberPrivileges
        Dim supported As Boolean = True
        Dim results As LiveObjects = Nothing

        ' Every call below is late bound through Object, so the arguments must fit that plug-in
        ' kind's Execute and IsSupporting at run time.
        If TypeOf plugIn Is CylaTotandard Then
            supported = plugIn.IsSupporting(user, privileges)
            Console.WriteLine("IsSupporting: " & supported)
            If supported OrElse force Then Console.WriteLine("Execute returned " & plugIn.Execute())
        ElseIf TypeOf plugIn Is CimeraPlugInObjectAction Then
            Dim selection As New CimeraObjects
            For Each item As CimeraObject In items.Where(Function(i) i IsNot Nothing)
                selection.Add(item)
            Next
            supported = plugIn.IsSupporting(user, privileges, selection)
            Console.WriteLine("IsSupporting: " & supported)
            If supported OrElse force Then Console.WriteLine("Execute returned " & plugIn.Execute(selection))
        ElseIf TypeOf plugIn Is CimeraPlugInCustomAction Then
            ' This kind is never asked IsSupporting, so -f makes no difference here.
            Console.WriteLine("Execute returned " & plugIn.Execute(items(0)))
        ElseIf TypeOf plugIn Is CimeraPlugInRelatedItems Then
            supported = plugIn.IsSupporting(user, privileges, items(0))
            Console.WriteLine("IsSupporting: " & supported)
            ' The list is created before Execute so the plug-in can fill it; the results are
            ' printed below.
            results = New LiveObjects
            If supported OrElse force Then Console.WriteLine("Execute returned " & plugIn.Execute(items(0), results))
        Else
            ' This branch needs at least an item id and a type id (args(2)). An optional args(3)
            ' is parsed as a CIObjectType name, matching case.
            Dim criteria As New ValidTypeCriteria With {.CITypeID = args(2)}
            If args.Length > 3 Then criteria.CIObjType = [Enum].Parse(GetType(CIObject.CIObjectType), args(3))
            Dim status As PluginReturnStatus = plugIn.Execute(items(0), criteria, results)
            Console.WriteLine("Execute returned " & status.ToString())
        End If
        If results IsNot Nothing Then
            For Each item As CIObject In results
                Console.WriteLine("  {0} {1} ({2})", item.ObjectID, item.CIName, gzSession.Cache.ToString(item.CIType))
            Next
        End If

        If Application.OpenForms.Count > 0 Then
            Dim context As New ApplicationContext
            ' Timer has Interval, Enabled and Tick, so it is the Windows Forms timer; its Tick
            ' runs inside Application.Run. Every 200 ms it checks for open forms and ends the loop
            ' once none are left, so the process does not exit while a plug-in's form is still
            ' open.
            Dim watch As New Timer With {.Interval = 200, .Enabled = True}
            AddHandler watch.Tick, Sub() If Application.OpenForms.Count = 0 Then context.ExitThread()
            Application.Run(context)
        End If
        Return 0
    End Function

End Module
