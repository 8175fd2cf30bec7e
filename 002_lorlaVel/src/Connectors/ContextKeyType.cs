/*
 * Kind of entity a context key refers to, from user to session.
 */
namespace lorlaVel.Connectors
{

    public enum ContextKeyType
    {
        User = 0,
        Client = 1,
        OrgUnit = 2,
        Store = 3,
        Device = 4,
        Customer = 5,
        Session = 6,
        Other = 7,
    }
}
