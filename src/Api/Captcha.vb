' Sends captcha.force and discards the result; as an Async Sub it cannot be awaited by callers.
Imports MicroVK.Api.Ex.ApiClients
Imports Newtonsoft.Json.Linq

Namespace Api

    Public Class Captcha
        Inherits VkClientBase

        Public Async Sub Force()
            Await MicroVkApi.GetResponse(Of JToken)("captcha.force", Nothing, False, 0)
        End Sub
    End Class
End Namespace
