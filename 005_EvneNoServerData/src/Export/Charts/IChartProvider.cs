/*
 * Disposable chart source that is initialized from an export configuration, filled with a list of
 * paired objects, sized, and has its fonts rescaled by a factor.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms.DataVisualization.Charting;

namespace EvneNo.Server.Data.Export.Charts
{
	public interface IChartProvider : IDisposable
	{
		void Initialize(ExportConfig config);
		Chart Chart { get; }
		void SetData(List<Pair<object, object>> data);
		int Width { get; set; }
		int Height { get; set; }
		void UpdateFonts(float factor);
	}
}
