namespace bp_dXML
{
    using System;
    using System.Runtime.InteropServices;

    /// <summary>
    /// The catalogue chooser's coclass interface that callers type with and create with New. Its
    /// members and IID are those of the newest interface generation, clsDBDxml___v8; CoClass names
    /// the class that New creates, which here is the stand-in in stubs/bp_dXML, since the
    /// registered component is not to be had.
    /// </summary>
    [ComImport, Guid("4E80CA7D-5EC2-44D8-BD61-07CEF6A12840"), CoClass(typeof(clsDBDxmlStandIn))]
    public interface clsDBDxml : clsDBDxml___v8
    {
    }

    /// <summary>
    /// The class interface of clsDBDxmlClass beside its methods (IDbdXmlCore); no caller uses it.
    /// </summary>
    public interface IDbdXml : IDbdXmlCore
    {
    }
}
