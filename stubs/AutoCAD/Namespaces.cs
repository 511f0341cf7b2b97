// Stand-in for the CAD host's API: the namespaces the plug-ins import that may hold nothing shared
// (each plug-in puts its own types into them in its own files). The anchors only make the names exist.
namespace Autodesk.AutoCAD { internal static partial class NamespaceAnchor { } }
namespace Autodesk.AutoCAD.Windows { internal static partial class NamespaceAnchor { } }
namespace Autodesk.AutoCAD.Publishing { internal static partial class NamespaceAnchor { } }
namespace Autodesk.AutoCAD.DatabaseServices.Filters { internal static partial class NamespaceAnchor { } }
namespace Autodesk.AutoCAD.Interop { internal static partial class NamespaceAnchor { } }
namespace Autodesk.AutoCAD.Interop.Common { internal static partial class NamespaceAnchor { } }
namespace Autodesk.BELRETEC.Interop.Land { internal static partial class NamespaceAnchor { } }
namespace Autodesk.BELRETEC.Interop.UiLand { internal static partial class NamespaceAnchor { } }
namespace Autodesk.Civil { internal static partial class NamespaceAnchor { } }
namespace Autodesk.Civil.DatabaseServices { internal static partial class NamespaceAnchor { } }
namespace Autodesk.Civil.DatabaseServices.Styles { internal static partial class NamespaceAnchor { } }
namespace Autodesk.Civil.Settings { internal static partial class NamespaceAnchor { } }
