/*
 * Request that carries a typed entity, set only through the constructor.
 */
namespace lorlaVel.Connectors
{
    public class RestRequest<TEntity> : RestRequest
    {
        public TEntity Entity { get; private set; }

        public RestRequest(string resource, TEntity entity) : base(resource)
        {
            Entity = entity;
        }
    }
}
