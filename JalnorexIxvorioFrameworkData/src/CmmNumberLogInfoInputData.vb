' Holds a group of log-related input values as a plain data object. Each public property reads or
' writes exactly one private field, with no validation, conversion or side effects. Callers set
' whichever properties they need and pass the object on. Nothing here requires a call order or
' ties one field to another.
Imports System.Data.SqlClient
Imports Jalnorex.Ixvorio.Framework.Library.Attribute


'************************************************************************
'* クラス名    ： CmmNumberLogInfoInputData
'* 
'*
'* 機能        ： CmmNumberLogInfo取得用クラス
'* 注意事項    ：
'* 履歴        ：
'* 作成日　　　： 2023/03/05
'* 
'***********************************************************************
<ClassVersionAttribute("11.1.1")>
Public Class CmmNumberLogInfoInputData
#Region "フィールド"
    ''' <summary>
    ''' Shoribi and the two fiscal-year fields keep Date.MinValue until set, so an unset date looks
    ''' the same as that minimum value.
    ''' </summary>
    Private m_Shoribi As DateTime
    ''' <summary>
    ''' The string fields start as Nothing, so getters return Nothing for any property never
    ''' assigned.
    ''' </summary>
    Private m_Shori As String
    Private m_Naiyo As String
    ''' <summary>
    ''' Biko stores an array reference, not a single string, and its accessors pass that reference
    ''' straight through.
    ''' </summary>
    Private m_Biko() As String
    Private m_AccountName As String
    ''' <summary>
    ''' FromJigyoNendo and ToJigyoNendo are independent bounds: a From date later than the To date
    ''' is accepted without complaint.
    ''' </summary>
    Private m_FromJigyoNendo As Date
    Private m_ToJigyoNendo As Date
    Private m_KomonsakiName As String
    Private m_KomonsakiID As String

#End Region

#Region "プロパティ"

    ''' <summary>
    ''' 処理日時
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Shoribi() As DateTime
        Get
            Return m_Shoribi
        End Get
        Set(ByVal Value As DateTime)
            m_Shoribi = Value
        End Set
    End Property

    ''' <summary>
    ''' 処理内容
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Shori() As String
        Get
            Return m_Shori
        End Get
        Set(ByVal Value As String)
            m_Shori = Value
        End Set
    End Property

    ''' <summary>
    ''' ログ
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Naiyo() As String
        Get
            Return m_Naiyo
        End Get
        Set(ByVal Value As String)
            m_Naiyo = Value
        End Set
    End Property

    ''' <summary>
    ''' 備考
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Biko() As String()
        Get
            ' The same array object is returned, so a caller changing its elements also changes
            ' what this object holds.
            Return m_Biko
        End Get
        Set(ByVal Value As String())
            ' The caller's array is kept as given, with no copy, so later edits to it by the
            ' caller show up here.
            m_Biko = Value
        End Set
    End Property

    ''' <summary>
    ''' アカウント名
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property AccountName() As String
        Get
            Return m_AccountName
        End Get
        Set(ByVal Value As String)
            m_AccountName = Value
        End Set
    End Property

    ''' <summary>
    ''' From事業年度
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property FromJigyoNendo() As Date
        Get
            Return m_FromJigyoNendo
        End Get
        Set(ByVal Value As Date)
            m_FromJigyoNendo = Value
        End Set
    End Property

    ''' <summary>
    ''' To 事業年度
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ToJigyoNendo() As Date
        Get
            Return m_ToJigyoNendo
        End Get
        Set(ByVal Value As Date)
            m_ToJigyoNendo = Value
        End Set
    End Property

    ''' <summary>
    ''' 更新者組織名
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property KomonsakiName() As String
        Get
            Return m_KomonsakiName
        End Get
        Set(ByVal Value As String)
            m_KomonsakiName = Value
        End Set
    End Property

    ''' <summary>
    ''' 更新者組織ID
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property KomonsakiID() As String
        Get
            Return m_KomonsakiID
        End Get
        Set(ByVal Value As String)
            ' The ID is stored exactly as given, with no trimming or format check.
            m_KomonsakiID = Value
        End Set
    End Property

#End Region

End Class
