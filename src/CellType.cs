using System;
using System.Linq;
using System.Drawing;

namespace MazeMaker {
    /// <summary>
    /// Describes a kind of thing that the maze maker creates. Every kind of thing
    /// has a PNG image that's associated with it, and a unique ID by which it can be looked up.
    /// </summary>
    public class CellType {
    /// <summary>
    /// 256 slots cover every byte value, so FromID can never index out of range; unregistered IDs
    /// give null.
    /// </summary>
    static CellType[] cellTypeByID = new CellType[256];

    //gets a CellType by its ID.
    public static CellType FromID(byte ID) {
        return cellTypeByID[ID];
    }

    public string name;
    //uri contains the path to the PNG image resource associated with this CellType.
    public string uri;
    //bitmap is loaded from ^that resource.
    public System.Drawing.Bitmap bitmap;

    private byte id;
    public byte ID { get { return id; } }

    //construct a new CellType. ID must be unique and non-zero.
    public CellType(string uri, byte ID) : this(uri, null, ID) { }
    public CellType(string uri, string name, byte ID) {
        // Zero is never stored here, so FromID(0) always returns null.
        if (ID == 0) {
            throw new ArgumentOutOfRangeException("ID", "ID for CellType \"" + name + "\" was zero. CellType IDs must be non-zero, because ID zero is reserved for the CellType of null.");
        } else if (CellType.FromID(ID) != null) {
            throw new ArgumentException("ID " + ID + " for CellType \"" + name + "\" is already taken by \"" + CellType.FromID(ID).name + "\". CellType IDs must be unique.", "ID");
        }

        // The bitmap is loaded first, so a type whose image fails to load is not registered.
        bitmap = new System.Drawing.Bitmap(uri);

        cellTypeByID[ID] = this;

        // A null name falls back to the uri, so ToString and duplicate-ID messages about this type
        // still have a label.
        this.name = name == null ? uri : name;
        this.uri = uri;
        id = ID;
            
    }

    public override string ToString() { return name + " (#" + id + ": " + uri + ")"; }

}
}
