/*
 * Writes an export configuration to a stream and reports the extension and content type of the
 * result.
 */
namespace EvneNo.Server.Data.Export
{
	public interface IExporter
	{
		void Export(ExportConfig config, System.IO.Stream stream);
		string Extension { get; }
		string ContentType { get; }
	}
}
