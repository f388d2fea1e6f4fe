/*
 * Splits each line of a fixed-width text file into trimmed column values, one width per column.
 * The constructor checks the widths against the base class's ColumnsCount and sums them into the
 * exact length every line must have. Process then cuts consecutive substrings of those widths from
 * the line, left to right.
 */
using EvneNo.Server.Data;
using EvneNo.Server.Data.Matches;
using EvneNo.Server.Data.ServiceJobs;
using EvneNo.Server.Data.SqlBuilder;
using EvneNo.Services.Processing.LogDataImport;
using System;
using System.Collections.Generic;
using System.IO.MemoryMappedFiles;

namespace EvneNo.Services.LogDataImport
{
    class FixedWidthLineProcessor: LineProcessor
    {
        public const int MaxLineWidth = 2048;

        public List<int> Widths { get; private set; }

        private int lineWidth;

        public FixedWidthLineProcessor( string path, List<int> widths ) : base(path)
        {
            if( widths.Count != ColumnsCount )
                throw new DataProcessingException( "The number of columns' widths is invalid." );

            lineWidth = 0;

            foreach( var width in widths )
            {
                if( width < 0 )
                    throw new DataProcessingException( "A negative width was specified" );

                if( width > MaxLineWidth )
                    throw new DataProcessingException( "The line width is too long" );

                lineWidth += width;
            }

            Widths = widths;
        }

        protected override List<string> Process( string line )
        {
            // With widths 3 and 5, lineWidth is 8: the line "ab cdefg" yields "ab" and "cdefg". A
            // null line, or one of any other length, is rejected before slicing.
            if( line == null || line.Length != lineWidth )
                throw new DataProcessingException( "The line has an invalid length." );

            var result = new List<string>();

            int i = 0;
            int start = 0;
            int width;

            for( ; i < Widths.Count; i++ )
            {
                width = Widths[i];
                result.Add( line.Substring( start, width ).Trim() );
                start += width;
            }

            return result;
        }
    }
}
