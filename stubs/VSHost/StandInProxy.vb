' Part of the stand-in for Visual Studio, which is not on these machines.
' The EnvDTE and CommandBars interfaces are large; this proxy lets a small plain class stand
' behind one of them: each call made through the interface goes to the plain class's method or
' property of the same name and number of arguments. A value returned where the interface
' declares another interface is wrapped the same way.
Imports System.Reflection
Imports System.Runtime.Remoting
Imports System.Runtime.Remoting.Messaging
Imports System.Runtime.Remoting.Proxies

Public Class StandInProxy
    Inherits RealProxy
    Implements IRemotingTypeInfo

    Private ReadOnly m_target As Object

    Public Sub New(ByVal interfaceType As Type, ByVal target As Object)
        MyBase.New(interfaceType)
        m_target = target
    End Sub

    Public Shared Function Wrap(Of T)(ByVal target As Object) As T
        Return CType(New StandInProxy(GetType(T), target).GetTransparentProxy(), T)
    End Function

    ''' <summary>
    ''' The plain object behind a proxy; any other object is returned as it is.
    ''' </summary>
    Public Shared Function Unwrap(ByVal value As Object) As Object
        If value IsNot Nothing AndAlso RemotingServices.IsTransparentProxy(value) Then
            Return CType(RemotingServices.GetRealProxy(value), StandInProxy).m_target
        End If
        Return value
    End Function

    Public Overrides Function Invoke(ByVal msg As IMessage) As IMessage
        Dim callMessage As IMethodCallMessage = CType(msg, IMethodCallMessage)
        Dim method As MethodInfo = CType(callMessage.MethodBase, MethodInfo)
        Try
            Dim targetMethod As MethodInfo = Nothing
            For Each candidate As MethodInfo In m_target.GetType().GetMethods(BindingFlags.Public Or BindingFlags.Instance)
                If candidate.Name = method.Name AndAlso candidate.GetParameters().Length = callMessage.ArgCount Then
                    targetMethod = candidate
                End If
            Next
            If targetMethod Is Nothing Then
                Throw New NotImplementedException(method.DeclaringType.Name & "." & method.Name & " is not part of the stand-in host")
            End If
            Dim result As Object = targetMethod.Invoke(m_target, callMessage.Args)
            If result IsNot Nothing AndAlso method.ReturnType.IsInterface AndAlso Not method.ReturnType.IsInstanceOfType(result) Then
                result = New StandInProxy(method.ReturnType, result).GetTransparentProxy()
            End If
            Return New ReturnMessage(result, Nothing, 0, callMessage.LogicalCallContext, callMessage)
        Catch ex As TargetInvocationException
            Return New ReturnMessage(ex.InnerException, callMessage)
        Catch ex As Exception
            Return New ReturnMessage(ex, callMessage)
        End Try
    End Function

    Public Function CanCastTo(ByVal fromType As Type, ByVal o As Object) As Boolean Implements IRemotingTypeInfo.CanCastTo
        Return fromType.IsAssignableFrom(GetProxiedType())
    End Function

    Public Property TypeName As String Implements IRemotingTypeInfo.TypeName
End Class
