namespace lorlaVel.Connectors
{
    /// <summary>
    /// A request without a body: the resource path, relative to the client's base URL.
    /// </summary>
    public class RestRequest
    {
        public string Resource { get; private set; }

        public RestRequest(string resource)
        {
            Resource = resource;
        }
    }
}
