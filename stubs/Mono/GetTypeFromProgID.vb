'*************************************************************************************************
'   Stand-in (代替) for System.Type.GetTypeFromProgID, which throws NotImplementedException under
'   Mono ("Unmanaged activation is not supported"). There is no COM registry here; as VB's
'   CreateObject does under Mono, a ProgID names a class of the loaded program whose ProgId
'   attribute has that value (case ignored). Gives Nothing when there is none, as Windows does
'   for a ProgID that is not registered (e.g. Word.Application on a machine without Office).
'*************************************************************************************************
Imports System.Reflection
Imports System.Runtime.InteropServices

Module GetTypeFromProgIDStandIn

    Public Function GetTypeFromProgID(ByVal progID As String) As Type
        Dim asm As Assembly
        Dim typ As Type
        Dim attr As ProgIdAttribute

        For Each asm In AppDomain.CurrentDomain.GetAssemblies()
            For Each typ In asm.GetTypes()
                attr = TryCast(Attribute.GetCustomAttribute(typ, GetType(ProgIdAttribute), False), ProgIdAttribute)
                If attr IsNot Nothing AndAlso String.Equals(attr.Value, progID, StringComparison.OrdinalIgnoreCase) Then
                    Return typ
                End If
            Next
        Next
        Return Nothing
    End Function

End Module
