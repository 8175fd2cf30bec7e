/*
 * Sends JSON requests to one base URL and unwraps the reply. GetAsync, PostAsync and DeleteAsync
 * only build an HttpRequestMessage from BaseUrl plus the request's Resource. SendAsync then adds
 * the headers, sends through the shared HttpClient, throws RestException for a non-success status,
 * and otherwise returns the envelope's Data.
 */
using System;
using System.Net.Http;
using System.Net.Http.Formatting;
using System.Net.Http.Headers;
using System.Threading;
using System.Threading.Tasks;
using Newtonsoft.Json;

namespace lorlaVel.Connectors
{
    /// <summary>
    /// JSON over HTTP against one base URL. Answers come in the RestResponse envelope and the
    /// client hands back its data; a failed status is thrown as RestException.
    /// </summary>
    public class RestClient
    {
        /// <summary>
        /// Static, so every RestClient shares one HttpClient; per-client values such as AccessKey
        /// go on each message, never on the shared client.
        /// </summary>
        private static readonly HttpClient Http = new HttpClient();
        private static readonly JsonMediaTypeFormatter Formatter = new JsonMediaTypeFormatter();

        public RestClient(string baseUrl)
        {
            // baseUrl must not be null. A base of "svc" becomes "svc/", so resource "api/v1/Logs"
            // gives "svc/api/v1/Logs"; a base that already ends in "/" is kept as it is.
            BaseUrl = baseUrl.EndsWith("/") ? baseUrl : baseUrl + "/";
        }

        public string BaseUrl { get; private set; }

        /// <summary>
        /// Sent as a header with every request when set.
        /// </summary>
        public string AccessKey { get; set; }

        public Task<T> GetAsync<T>(RestRequest request, CancellationToken? token = null)
        {
            // The resource is appended unescaped, so any ids in it must already be escaped, as
            // ServiceRoutes.Format does.
            return SendAsync<T>(new HttpRequestMessage(HttpMethod.Get, BaseUrl + request.Resource), token);
        }

        public Task<TOut> PostAsync<TIn, TOut>(RestRequest<TIn> request, CancellationToken? token = null)
        {
            var message = new HttpRequestMessage(HttpMethod.Post, BaseUrl + request.Resource)
            {
                Content = new ObjectContent<TIn>(request.Entity, Formatter)
            };
            return SendAsync<TOut>(message, token);
        }

        public Task<TOut> DeleteAsync<TOut>(RestRequest request, CancellationToken? token = null)
        {
            return SendAsync<TOut>(new HttpRequestMessage(HttpMethod.Delete, BaseUrl + request.Resource), token);
        }

        private async Task<T> SendAsync<T>(HttpRequestMessage message, CancellationToken? token)
        {
            message.Headers.Accept.Add(new MediaTypeWithQualityHeaderValue("application/json"));
            if (!string.IsNullOrEmpty(AccessKey))
                message.Headers.Add(ServiceRoutes.AccessKeyHeader, AccessKey);

            // Disposing the message also disposes a POST's ObjectContent.
            using (message)
            using (var response = await Http.SendAsync(message, token ?? CancellationToken.None).ConfigureAwait(false))
            {
                // The error is built while the response is still open, before the using disposes
                // it.
                if (!response.IsSuccessStatusCode)
                    throw await RestException.BuildAsync(response).ConfigureAwait(false);

                var envelope = await response.Content.ReadAsAsync<RestResponse<T>>(new[] { Formatter }).ConfigureAwait(false);
                // A body that deserializes to null returns default(T): null for reference types, 0
                // for int.
                return envelope == null ? default(T) : envelope.Data;
            }
        }
    }
}
