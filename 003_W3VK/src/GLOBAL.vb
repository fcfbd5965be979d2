' Module-level public variables shared across the program: the current user's identity and role, a
' fixed eight-digit code, and many Integer and Boolean values that start at 0 or False, plus an
' Array and a Form reference.
Option Strict On
Option Explicit On 

Module [GLOBAL]
    Public USER_ID As String = "sa"
    Public USER_FIO As String = "sa"
    ''' <summary>
    ''' Unlike USER_ID and USER_FIO, USER_ROLE has no initializer, so it holds Nothing until it is
    ''' assigned.
    ''' </summary>
    Public USER_ROLE As String
    Public OKPOB As String = "01234567"
    Public ResidentAdd, UpolnomRAdd, In_PartnerAdd, SchetAdd As Integer
    Public PS_ContractAdd, PS_CreditAdd, SPRAdd, VAL_OPRAdd, OplataAdd As Integer
    Public SPR_VAL_OPRDel, SPR_DEL, VAL_OPR_DEL, CONFIRM_DEL, CONFIRM_DOC_DEL, CONFIRM_SPR_DEL, SPR_DOC_ADD, SPR_CONFIRM_ADD As Integer
    Public RUB_DEL, RUB_OPR_DEL, RUB_SPR_DEL, SPR_RUB_ADD, SPR_OPR_ADD As Integer
    'Таблицы резерва
    Public OBESPECHAdd, REZERV, REZERV_V, REZERVAdd, REZERV_VAdd, KontraktAdd, KREDITAdd, FiltrProject As Integer

    Public ResidentsCount As Long
    Public UpolnomRCount As Integer, In_PartnerCount As Integer, SchetaCount As Integer, PSContractCount As Integer, PSCreditCount As Integer
    Public SPR_VAL_OPR_Count As Integer, SPR_VAL_OPR_GridCount As Integer, SPR_CONFIRM_Count As Integer
    Public SPR_CONFIRM_GridCount As Integer, SPR_RUB_Count As Integer, SPR_RUB_GridCount As Integer
    Public PS_OLDCount, OplataCount As Integer
    ''' <summary>
    ''' In VB a trailing As Integer applies to every name before it in its group, so all five names
    ''' here are Integer.
    ''' </summary>
    Public OBESPECHCount, REZERVCount, REZERV_VCount As Integer, KontraktCount, KREDITCount As Integer
    Public MDIArray As Array, MDIActive As Form
    Public OTCHET_SPR_VAL_OPR, OTCHET_SPR_CONFIRM, OTCHET_SPR_RUB As Boolean

End Module
