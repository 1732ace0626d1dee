Imports System.Reflection
Imports Autodesk.AutoCAD.Runtime

''' <summary>
''' Does the CAD host's part and no more: loads the plug-in, creates its extension application,
''' calls Initialize, then runs the command named on each line of standard input.
''' </summary>
Public Module Program
    ''' <summary>
    ''' The first argument names the plug-in assembly. Without one, the DLL beside this executable
    ''' is loaded. The result is always 0, returned once standard input ends.
    ''' </summary>
    Function Main(args As String()) As Integer
        Dim pluginPath = If(args.Length > 0, args(0), IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Civil3DILTools2019.dll"))
        Dim plugin = Assembly.LoadFrom(pluginPath)
        Dim types = plugin.GetTypes()
        ' Only the first concrete type implementing IExtensionApplication is created and
        ' initialized, and this happens before any command is looked up. If there is no such type,
        ' no Initialize runs.
        Dim appType = types.FirstOrDefault(Function(t) GetType(IExtensionApplication).IsAssignableFrom(t) AndAlso Not t.IsAbstract)
        ' Holds one object per declaring type. Instance commands of one class therefore share that
        ' object across calls, and the application object also serves any commands its own class
        ' declares.
        Dim instances As New Dictionary(Of Type, Object)
        If appType IsNot Nothing Then
            instances(appType) = Activator.CreateInstance(appType)
            DirectCast(instances(appType), IExtensionApplication).Initialize()
        End If

        ' Command names match regardless of case. When two methods share a GlobalName, the one
        ' found later replaces the earlier one.
        Dim commands As New Dictionary(Of String, MethodInfo)(StringComparer.OrdinalIgnoreCase)
        For Each t In types
            For Each m In t.GetMethods(BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.Static)
                For Each a As CommandMethodAttribute In m.GetCustomAttributes(GetType(CommandMethodAttribute), False)
                    commands(a.GlobalName) = m
                Next
            Next
        Next
        Console.WriteLine("Loaded " & IO.Path.GetFileName(pluginPath) & ": " & commands.Count & " commands" &
                          If(commands.Count = 0, "", ": " & String.Join(", ", commands.Keys.OrderBy(Function(k) k))))

        Do
            Console.Write("Command: ")
            Dim line = Console.ReadLine()
            ' Nothing means standard input has ended, which ends the loop.
            If line Is Nothing Then Exit Do
            line = line.Trim()
            If line = "" Then Continue Do
            Dim m As MethodInfo = Nothing
            If Not commands.TryGetValue(line, m) Then
                Console.WriteLine("Unknown command: " & line)
                Continue Do
            End If
            Dim target As Object = Nothing
            If Not m.IsStatic Then
                If Not instances.TryGetValue(m.DeclaringType, target) Then
                    target = Activator.CreateInstance(m.DeclaringType)
                    instances(m.DeclaringType) = target
                End If
            End If
            Try
                m.Invoke(target, Nothing)
            Catch ex As TargetInvocationException
                ' An exception thrown inside the command arrives wrapped in
                ' TargetInvocationException. Its inner message is printed and the loop asks for
                ' the next command.
                Console.WriteLine("Command failed: " & ex.InnerException.Message)
            End Try
        Loop
        Return 0
    End Function
End Module
