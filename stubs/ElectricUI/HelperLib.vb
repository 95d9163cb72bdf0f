' Stand-in for the ElectricUI framework: HelperLib reads a value of the JSON object that a page's
' script sends to a handler function (a Dictionary(Of String, Object) or a Newtonsoft JObject).
Namespace ElectricUI

    Public Module HelperLib

        ''' <summary>The raw JSON scalar under key (String, Boolean, Integer/Long, Double), or defaultValue when the key is missing.</summary>
        Public Function getValueFromJSDataObject(jsonObj As Object, key As String, Optional defaultValue As Object = Nothing) As Object
            If TypeOf jsonObj Is JObject Then
                Dim tok As JToken = Nothing
                If Not DirectCast(jsonObj, JObject).TryGetValue(key, tok) Then Return defaultValue
                Return Json.ToNative(tok)
            End If
            Dim d = TryCast(jsonObj, IDictionary(Of String, Object))
            If d IsNot Nothing Then
                Dim v As Object = Nothing
                If Not d.TryGetValue(key, v) Then Return defaultValue
                Return If(TypeOf v Is JToken, Json.ToNative(v), v)
            End If
            Dim nd = TryCast(jsonObj, IDictionary)
            If nd IsNot Nothing AndAlso nd.Contains(key) Then Return nd(key)
            Return defaultValue
        End Function

    End Module

    ''' <summary>JSON text to and from plain .NET values (Dictionary, List, scalars).</summary>
    Friend Module Json
        Function Parse(text As String) As Object
            Return ToNative(JToken.Parse(text))
        End Function

        Function ToNative(tok As JToken) As Object
            Select Case tok.Type
                Case JTokenType.Object
                    Dim d As New Dictionary(Of String, Object)
                    For Each p As JProperty In DirectCast(tok, JObject).Properties()
                        d(p.Name) = ToNative(p.Value)
                    Next
                    Return d
                Case JTokenType.Array
                    Return DirectCast(tok, JArray).Select(Function(t) ToNative(t)).ToArray()
                Case JTokenType.Integer
                    Dim v = DirectCast(tok, JValue).Value
                    If TypeOf v Is Long AndAlso CLng(v) >= Integer.MinValue AndAlso CLng(v) <= Integer.MaxValue Then Return CInt(v)
                    Return v
                Case JTokenType.Float
                    Return CDbl(DirectCast(tok, JValue).Value)
                Case JTokenType.Null, JTokenType.Undefined
                    Return Nothing
                Case Else
                    Return DirectCast(tok, JValue).Value
            End Select
        End Function

        Function ToText(value As Object) As String
            Return Newtonsoft.Json.JsonConvert.SerializeObject(value)
        End Function
    End Module

End Namespace
