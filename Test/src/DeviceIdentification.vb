Imports Obraria.HAL
Imports Obraria
Imports ST.Protocol

''' <summary>
''' Classifies terminals by connection type and by model family.
''' </summary>
Public Class DeviceIdentification
    ''' <summary>
    ''' The connection-type checks compare against a fixed list by reference identity, while the
    ''' model checks below test derivation. A new Ethernet model must be added to this list
    ''' explicitly to be recognised.
    ''' </summary>
    Public Shared Function IsEthernetDevice(ByVal type As Type) As Boolean
        ' Only exact types match, so a subclass of a listed type returns False. A Nothing type
        ' also returns False.
        If type Is GetType(ST.STA50.STA50Ethernet) OrElse
            type Is GetType(ST.STK50.STK50Ethernet) OrElse
            type Is GetType(ST.STC50.STC50Ethernet) OrElse
            type Is GetType(MDA.MDAEthernet) OrElse
            type Is GetType(ZKTA.RFIDEthernet) OrElse
            type Is GetType(ZKTA.BioEthernet) OrElse
            type Is GetType(ZKTA.RFIDBlackAndWhiteEthernet) OrElse
            type Is GetType(ZKTA.BioBlackAndWhiteEthernet) OrElse
            type Is GetType(C3.C3Ethernet) Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Shared Function IsEthernetDevice(ByVal typeFullName As String) As Boolean
        ' Type.GetType returns Nothing for a name it cannot resolve. The result is then False, not
        ' an exception. Types from other assemblies need an assembly-qualified name.
        Return IsEthernetDevice(Type.GetType(typeFullName))
    End Function

    ''' <summary>
    ''' Only four types are listed, and none belongs to the ZKTA or C3 families, so every ZKTA or C3
    ''' type returns False here. A Nothing type also returns False, because Is against a real type
    ''' is never true for Nothing.
    ''' </summary>
    Public Shared Function IsRS485Device(ByVal type As Type) As Boolean
        If type Is GetType(ST.STA50.STA50RS485) OrElse
            type Is GetType(ST.STK50.STK50RS485) OrElse
            type Is GetType(ST.STC50.STC50RS485) OrElse
            type Is GetType(MDA.MDA485) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' This overload keeps no list of its own, so changes to the Type overload above carry over to
    ''' it.
    ''' </summary>
    Public Shared Function IsRS485Device(ByVal typeFullName As String) As Boolean
        Return IsRS485Device(Type.GetType(typeFullName))
    End Function

    ''' <summary>
    ''' Three types are listed, with no STC50, ZKTA or C3 entry. OrElse stops at the first match, so
    ''' the order of the comparisons does not change the result.
    ''' </summary>
    Public Shared Function IsGSMDevice(ByVal type As Type) As Boolean
        If type Is GetType(ST.STK50.STK50GSM) OrElse
            type Is GetType(MDA.MDAGSM) OrElse
            type Is GetType(ST.STA50.STA50GSM) Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Shared Function IsGSMDevice(ByVal typeFullName As String) As Boolean
        Return IsGSMDevice(Type.GetType(typeFullName))
    End Function

    Public Shared Function IsMDADevice(ByVal type As Type) As Boolean
        ' IsSubclassOf is False for MDABase itself, so only derived types count. The same rule
        ' holds for every model check in this class.
        If type IsNot Nothing AndAlso type.IsSubclassOf(GetType(MDA.MDABase)) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' The name is resolved first, and then the derivation test of the Type overload is applied. A
    ''' name that cannot be resolved falls through to that overload's Nothing guard.
    ''' </summary>
    Public Shared Function IsMDADevice(ByVal typeFullName As String) As Boolean
        Return IsMDADevice(Type.GetType(typeFullName))
    End Function

    Public Shared Function IsMDADevice(ByVal dev As HAL.Device) As Boolean
        ' A Nothing device returns False. The test uses the runtime type, so any class derived
        ' from MDABase matches.
        If dev IsNot Nothing AndAlso dev.GetType().IsSubclassOf(GetType(MDA.MDABase)) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' The IsNot Nothing test must come first. AndAlso short-circuits, so IsSubclassOf is never
    ''' called on Nothing, which would raise a NullReferenceException.
    ''' </summary>
    Public Shared Function IsSTK50Device(ByVal type As Type) As Boolean
        If type IsNot Nothing AndAlso type.IsSubclassOf(GetType(ST.STK50.STK50Base)) Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Shared Function IsSTK50Device(ByVal typeFullName As String) As Boolean
        Return IsSTK50Device(Type.GetType(typeFullName))
    End Function

    ''' <summary>
    ''' This gives the same result as passing dev.GetType() to the Type overload, but it also
    ''' tolerates a Nothing device.
    ''' </summary>
    Public Shared Function IsSTK50Device(ByVal dev As HAL.Device) As Boolean
        If dev IsNot Nothing AndAlso dev.GetType().IsSubclassOf(GetType(ST.STK50.STK50Base)) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' GetKeys in DatabaseUtilities tests TypeOf dev Is STA50Base, which also accepts an object
    ''' whose runtime type is STA50Base itself. This check rejects that case, so the two tests can
    ''' disagree.
    ''' </summary>
    Public Shared Function IsSTA50Device(ByVal type As Type) As Boolean
        If type IsNot Nothing AndAlso type.IsSubclassOf(GetType(ST.STA50.STA50Base)) Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Shared Function IsSTA50Device(ByVal typeFullName As String) As Boolean
        Return IsSTA50Device(Type.GetType(typeFullName))
    End Function

    Public Shared Function IsSTA50Device(ByVal dev As HAL.Device) As Boolean
        If dev IsNot Nothing AndAlso dev.GetType().IsSubclassOf(GetType(ST.STA50.STA50Base)) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' IsSubclassOf walks the whole inheritance chain, so a class several levels below STC50Base
    ''' still matches.
    ''' </summary>
    Public Shared Function IsSTC50Device(ByVal type As Type) As Boolean
        If type IsNot Nothing AndAlso type.IsSubclassOf(GetType(ST.STC50.STC50Base)) Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Shared Function IsSTC50Device(ByVal typeFullName As String) As Boolean
        Return IsSTC50Device(Type.GetType(typeFullName))
    End Function

    Public Shared Function IsSTC50Device(ByVal dev As HAL.Device) As Boolean
        If dev IsNot Nothing AndAlso dev.GetType().IsSubclassOf(GetType(ST.STC50.STC50Base)) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' This family test is independent of IsEthernetDevice. A new ZKTA class passes here
    ''' automatically but counts as Ethernet only once it is added to that list.
    ''' </summary>
    Public Shared Function IsZKTADevice(ByVal type As Type) As Boolean
        If type IsNot Nothing AndAlso type.IsSubclassOf(GetType(ZKTA.ZKTABase)) Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Shared Function IsZKTADevice(ByVal typeFullName As String) As Boolean
        Return IsZKTADevice(Type.GetType(typeFullName))
    End Function

    Public Shared Function IsZKTADevice(ByVal dev As HAL.Device) As Boolean
        If dev IsNot Nothing AndAlso dev.GetType().IsSubclassOf(GetType(ZKTA.ZKTABase)) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' C3Ethernet is the only C3 type named in the connection checks, so other C3 classes pass this
    ''' test but none of the connection tests.
    ''' </summary>
    Public Shared Function IsC3Device(ByVal type As Type) As Boolean
        If type IsNot Nothing AndAlso type.IsSubclassOf(GetType(C3.C3Base)) Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Shared Function IsC3Device(ByVal typeFullName As String) As Boolean
        Return IsC3Device(Type.GetType(typeFullName))
    End Function

    ''' <summary>
    ''' A Nothing device returns False instead of throwing, matching the other instance overloads.
    ''' </summary>
    Public Shared Function IsC3Device(ByVal dev As HAL.Device) As Boolean
        If dev IsNot Nothing AndAlso dev.GetType().IsSubclassOf(GetType(C3.C3Base)) Then
            Return True
        Else
            Return False
        End If
    End Function

End Class
