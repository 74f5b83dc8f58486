// Stand-in for MsHtmHstInterop, the interop library through which a program hosting Internet Explorer
// takes over the browser's user interface, which does not exist here. A document takes a UI handler
// (ICustomDoc); the handler and the types its methods name are here with no members, since no engine
// here calls them.
namespace MsHtmHstInterop
{
    /// <summary>What the browser asks its host about menus, keys, drag and drop and its frame.</summary>
    public interface IDocHostUIHandler
    {
    }

    /// <summary>A document that lets its host set the UI handler.</summary>
    public interface ICustomDoc
    {
        void SetUIHandler(IDocHostUIHandler pUIHandler);
    }

    public interface IDataObject
    {
    }

    public interface IDropTarget
    {
    }

    public interface IOleInPlaceUIWindow
    {
    }

    public interface IOleInPlaceActiveObject
    {
    }

    public interface IOleCommandTarget
    {
    }

    public interface IOleInPlaceFrame
    {
    }

    public struct _DOCHOSTUIINFO
    {
    }

    public struct tagRECT
    {
    }

    public struct tagPOINT
    {
    }

    public struct tagMSG
    {
    }
}
