Imports MicroVK.Api.Ex
Imports MicroVK.Api.Ex.ApiClients

Namespace Api
Partial Public Class Account : Inherits VkClientBase

    ''' <summary>
    ''' Задано ли состояние "Оффлайн"
    ''' </summary>
    Public IsSetOffline As Boolean

    ''' <summary>
    ''' Время последнего вызова <see cref="SetOffline"></see>
    ''' </summary>
    Public SetOfflineTime As Date

    ''' <summary>
    ''' Делает пользователя online
    ''' </summary>
    ''' <param name="void">1 — появится иконка, свидетельствующая о том, что пользователь использует мобильное приложение, 0 — сообщение об использовании мобильного приложения не появится, если до этого оно было установлено данным методом </param>
    Public Async Function SetOnline(Optional void As Boolean = False) As Task(Of Boolean)
        ' Cleared before the early return, so the offline flag resets even when no request is
        ' sent.
        IsSetOffline = False
        'Нет смысла
        If Not My.Settings.PermanentOnline OrElse My.Settings.AccessToken.IsNullOrEmpty Then Return False
        Dim r = Await MicroVkApi.GetResponse(Of Integer)("account.setOnline", {{"void", void.ToVKInt}}, False, 0)
        Return r.FromVKBool
    End Function

    ''' <summary>
    ''' Устанавливает состояние пользователя "Оффлайн"
    ''' </summary>
    Public Async Function SetOffline() As Task(Of Boolean)
        ' The flag and the time are set before the request, so they stay set even if the call
        ' throws or returns false.
        IsSetOffline = True
        SetOfflineTime = Now
        Dim r = Await MicroVkApi.GetResponse(Of Integer)("account.setOffline", Nothing, False, 0)
        Return r.FromVKBool
    End Function


End Class
End Namespace
