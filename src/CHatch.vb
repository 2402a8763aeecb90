' Holds one hatch record: a string id, a block name and a fill colour string, each behind a plain
' property.
Option Explicit On
Option Strict On

Imports System

Public Class CHatch

    Private _IDstring As String
    Private _couleurRemplissage As String
    ''' <summary>
    ''' Created as an empty CEntitys with each instance and reachable only within the assembly.
    ''' </summary>
    Friend baseentity As CEntitys = New CEntitys
    Friend _Block As String

    Public Property id As String
        Get
            Return _IDstring
        End Get
        Set(ByVal Value As String)
            _IDstring = Value
        End Set
    End Property
    Public Property Block() As String
        Get
            Return _Block
        End Get
        Set(ByVal Value As String)
            _Block = Value
        End Set
    End Property
    Public Property couleurRemplissage() As String
        Get
            Return _couleurRemplissage
        End Get
        Set(ByVal Value As String)
            _couleurRemplissage = Value
        End Set
    End Property
End Class
