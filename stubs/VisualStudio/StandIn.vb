' Part of the stand-in for Visual Studio's automation model (EnvDTE). Each stand-in object is a
' plain class; a RealProxy lets it pass for Visual Studio's interfaces and answers a call with the
' member of the same name, so only the members that the add-in calls are written.
Imports System.Reflection
Imports System.Runtime.Remoting
Imports System.Runtime.Remoting.Messaging
Imports System.Runtime.Remoting.Proxies

Public MustInherit Class StandIn
    Private ReadOnly _interface As Type
    Private _proxy As Object

    Protected Sub New(ByVal [interface] As Type)
        _interface = [interface]
    End Sub

    ''' <summary>This object as Visual Studio's interfaces show it; the same proxy every time.</summary>
    Public Function Proxy() As Object
        If _proxy Is Nothing Then _proxy = New InterfaceProxy(Me, _interface).GetTransparentProxy()
        Return _proxy
    End Function

    ''' <summary>A value that stands for the property of that name, where the class holds values.</summary>
    Friend Overridable Function TryGetValue(ByVal name As String, ByRef value As Object) As Boolean
        Return False
    End Function

    ''' <summary>The stand-in behind a proxy that this class made.</summary>
    Friend Shared Function FromProxy(ByVal proxy As Object) As StandIn
        Return CType(DirectCast(RemotingServices.GetRealProxy(proxy), InterfaceProxy).Target, StandIn)
    End Function
End Class

Friend Class InterfaceProxy
    Inherits RealProxy
    Implements IRemotingTypeInfo

    Friend ReadOnly Target As Object
    Private ReadOnly _interface As Type

    Friend Sub New(ByVal target As Object, ByVal [interface] As Type)
        MyBase.New([interface])
        Me.Target = target
        _interface = [interface]
    End Sub

    Public Property TypeName As String Implements IRemotingTypeInfo.TypeName
        Get
            Return _interface.FullName
        End Get
        Set(ByVal value As String)
        End Set
    End Property

    ''' <summary>The proxy passes for its interface and for each interface that it inherits.</summary>
    Public Function CanCastTo(ByVal fromType As Type, ByVal o As Object) As Boolean Implements IRemotingTypeInfo.CanCastTo
        Return fromType.IsAssignableFrom(_interface)
    End Function

    Public Overrides Function Invoke(ByVal msg As IMessage) As IMessage
        Dim methodCall As IMethodCallMessage = DirectCast(msg, IMethodCallMessage)
        Dim args() As Object = methodCall.Args
        Try
            Return New ReturnMessage(Dispatch(methodCall.MethodName, args), args, args.Length, methodCall.LogicalCallContext, methodCall)
        Catch ex As TargetInvocationException
            Return New ReturnMessage(ex.InnerException, methodCall)
        Catch ex As Exception
            Return New ReturnMessage(ex, methodCall)
        End Try
    End Function

    Private Function Dispatch(ByVal name As String, ByVal args() As Object) As Object
        Select Case name
            Case "Equals" : Return args(0) Is GetTransparentProxy()
            Case "GetHashCode" : Return Target.GetHashCode()
            Case "ToString" : Return Target.ToString()
        End Select
        Dim type As Type = Target.GetType()
        If name.StartsWith("get_") OrElse name.StartsWith("set_") Then
            Dim isSet As Boolean = name.StartsWith("set_")
            Dim indexCount As Integer = args.Length - If(isSet, 1, 0)
            For Each p As PropertyInfo In type.GetProperties()
                If p.Name = name.Substring(4) AndAlso p.GetIndexParameters().Length = indexCount Then
                    Dim index(indexCount - 1) As Object
                    Array.Copy(args, index, indexCount)
                    If Not isSet Then Return p.GetValue(Target, index)
                    p.SetValue(Target, args(indexCount), index)
                    Return Nothing
                End If
            Next
        End If
        For Each m As MethodInfo In type.GetMethods()
            If m.Name = name AndAlso m.GetParameters().Length = args.Length Then Return m.Invoke(Target, args)
        Next
        Dim value As Object = Nothing
        If name.StartsWith("get_") AndAlso args.Length = 0 AndAlso DirectCast(Target, StandIn).TryGetValue(name.Substring(4), value) Then Return value
        ' A collection's Item is a method in some interfaces and a default property in others.
        If name.StartsWith("get_") Then Return Dispatch(name.Substring(4), args)
        Throw New NotImplementedException(_interface.Name & "." & name & " is not part of the Visual Studio stand-in.")
    End Function
End Class
