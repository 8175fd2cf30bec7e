namespace lorlaVel.Connectors
{
    /// <summary>
    /// The JSON body a service sends with a failed request.
    /// </summary>
    public class ApiError
    {
        public string Code { get; set; }
        public string Message { get; set; }
    }
}
