/*
 * Exercises RestClient against the loyalty service fixture: unwrapping a reply's envelope data,
 * turning an error reply into a RestException with its status and error code, and sending the
 * access key. A last test checks how the Date type reads and writes JSON.
 */
using System;
using System.Net;
using System.Threading.Tasks;
using lorlaVel.Connectors;
using lorlaVel.Entities;
using Newtonsoft.Json;
using Xunit;

namespace LorlaVel.Tests.Sdk
{
    [Collection(LoyaltyServiceFixture.Collection)]
    public class RestClientTests
    {
        private readonly LoyaltyServiceFixture _fixture;

        public RestClientTests(LoyaltyServiceFixture fixture)
        {
            _fixture = fixture;
        }

        [Fact]
        public async Task EnvelopeDataIsReturned()
        {
            var client = new RestClient(_fixture.BaseUrl);

            // The route is filled with the login domain "demo"; the reply echoes that domain and
            // gives an engine URL under the fixture's base URL.
            var urls = await client.GetAsync<ServiceUrls>(new RestRequest(ServiceRoutes.Format(ServiceRoutes.ServiceUrls, "demo")));

            Assert.Equal("demo", urls.LoginDomain);
            Assert.StartsWith(_fixture.BaseUrl, urls.LoyaltyEngineApiUrl);
        }

        [Fact]
        public async Task FailedRequestThrowsWithTheServiceError()
        {
            var client = new RestClient(_fixture.BaseUrl);
            // An empty command has no connector key, so the service answers 400 with the code
            // ConnectorKeyRequired in its JSON error and no HtmlError is set.
            var request = new RestRequest<ProvisionPluginSessionCommand>(ServiceRoutes.ProvisionSessions + "Plugins", new ProvisionPluginSessionCommand());

            var error = await Assert.ThrowsAsync<RestException>(() => client.PostAsync<ProvisionPluginSessionCommand, ProvisionSession>(request));

            Assert.Equal(HttpStatusCode.BadRequest, error.StatusCode);
            Assert.Equal("ConnectorKeyRequired", error.Error.Code);
            Assert.Null(error.HtmlError);
        }

        [Fact]
        public async Task AccessKeyIsSentWithEveryRequest()
        {
            // Both clients call the same route; only the one with an AccessKey is let in, and the
            // other gets 401.
            var anonymous = new RestClient(_fixture.LoyaltyEngineUrl);
            var device = new RestClient(_fixture.LoyaltyEngineUrl) { AccessKey = LoyaltyServiceFixture.AccessKey };

            var error = await Assert.ThrowsAsync<RestException>(() => anonymous.GetAsync<object>(new RestRequest(ServiceRoutes.SystemChannels)));
            var channels = await device.GetAsync<object[]>(new RestRequest(ServiceRoutes.SystemChannels));

            Assert.Equal(HttpStatusCode.Unauthorized, error.StatusCode);
            Assert.NotEmpty(channels);
        }

        [Fact]
        public void DateReadsTheDayOfAnIsoDateTime()
        {
            // An ISO date-time keeps only its day, a JSON null gives a null Date?, and a
            // serialize-then-read round trip casts back to midnight of that same day.
            var date = JsonConvert.DeserializeObject<Date>("\"2027-03-15T23:30:00\"");
            var none = JsonConvert.DeserializeObject<Date?>("null");

            Assert.Equal(new Date(2027, 3, 15), date);
            Assert.Null(none);
            Assert.Equal(new DateTime(2027, 3, 15), (DateTime)JsonConvert.DeserializeObject<Date>(JsonConvert.SerializeObject(date)));
        }
    }
}
