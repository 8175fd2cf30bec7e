/*
 * JSON envelope for a REST reply, with lowercase JSON names for context, status, data, message and
 * code. The non-generic form types Data as object.
 */
using Newtonsoft.Json;

namespace lorlaVel.Connectors
{
    public class RestResponse<TData>
    {
        [JsonProperty("context")]
        public string Context { get; set; }

        [JsonProperty("status")]
        public string Status { get; set; }

        [JsonProperty("data")]
        public TData Data { get; set; }

        [JsonProperty("message")]
        public string Message { get; set; }

        [JsonProperty("code")]
        public string Code { get; set; }
    }

    public class RestResponse : RestResponse<object> { }
}
