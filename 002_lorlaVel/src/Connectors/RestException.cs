/*
 * Turns a failed HTTP response into an exception carrying its status code and reason phrase, plus
 * the body read as a structured error for JSON or as raw text for HTML. BuildAsync reads the body;
 * the constructors set only the status and message.
 */
using System;
using System.Net;
using System.Net.Http;
using System.Threading.Tasks;
using System.Net.Http.Headers;
using System.Net.Http.Formatting;
namespace lorlaVel.Connectors {
    public class RestException : Exception {
        public HttpStatusCode StatusCode { get; private set; }
        public ApiError Error { get; private set; }
        public string HtmlError { get; private set; }

        public RestException(HttpResponseMessage response)
            : this(response.StatusCode, response.ReasonPhrase) { }

        public RestException(HttpStatusCode code, string reason)
            : base(reason) {

            StatusCode = code;
        }

        public static async Task<RestException> BuildAsync(HttpResponseMessage response) {

            var ex = new RestException(response);

            // The body is read only when a content type is present and the length is not reported
            // as zero; an unknown (null) length still passes.
            if ((
                    response.Content.Headers.ContentLength == 0 ||
                    response.Content.Headers.ContentType == null
                ) == false) {
                // Media types other than the three matched leave both Error and HtmlError null.
                if (response.Content.Headers.ContentType.MediaType == "application/json") {
                    ex.Error = await response.Content.ReadAsAsync<ApiError>();
                }
                else if (response.Content.Headers.ContentType.MediaType == "text/json") {
                    ex.Error = await response.Content.ReadAsAsync<ApiError>();
                }
                else if (response.Content.Headers.ContentType.MediaType == "text/html") {
                    ex.HtmlError = await response.Content.ReadAsStringAsync();
                }
            }

            return ex;
        }
    }
}
