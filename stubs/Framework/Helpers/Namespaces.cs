// Stand-in for namespaces of the maker's libraries that the code imports but takes no type from
// (LorlaVel.CommonControls, LorlaVel.Controls.Extensions/.Properties, LorlaVel.VSFramework.Base,
// .Base.Messaging, .Controls, .Forms, .Legacy, .MediaObjects[.Services], .Reporting, .RMS, .Security,
// .OrderProcessing.Promotions, Div.RMS.LineItemInquiry): an import compiles only when its namespace
// holds a public type, so each holds one empty marker.
namespace LorlaVel.CommonControls { public static class NamespaceMarker { } }
namespace LorlaVel.Controls.Extensions { public static class NamespaceMarker { } }
namespace LorlaVel.Controls.Properties { public static class NamespaceMarker { } }
namespace LorlaVel.VSFramework.Base { public static class NamespaceMarker { } }
namespace LorlaVel.VSFramework.Base.Messaging { public static class NamespaceMarker { } }
namespace LorlaVel.VSFramework.Controls { public static class NamespaceMarker { } }
namespace LorlaVel.VSFramework.Forms { public static class NamespaceMarker { } }
namespace LorlaVel.VSFramework.Legacy { public static class NamespaceMarker { } }
namespace LorlaVel.VSFramework.MediaObjects { public static class NamespaceMarker { } }
namespace LorlaVel.VSFramework.MediaObjects.Services { public static class NamespaceMarker { } }
namespace LorlaVel.VSFramework.Reporting { public static class NamespaceMarker { } }
namespace LorlaVel.VSFramework.RMS { public static class NamespaceMarker { } }
namespace LorlaVel.VSFramework.Security { public static class NamespaceMarker { } }
namespace LorlaVel.VSFramework.OrderProcessing.Promotions { public static class NamespaceMarker { } }
namespace Div.RMS.LineItemInquiry { public static class NamespaceMarker { } }
