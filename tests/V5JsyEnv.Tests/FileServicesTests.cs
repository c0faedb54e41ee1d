/*
 * Sets a temp file's access and modification times through FILEServices.utime as seconds since
 * 1970, then reads them back through FILEServices and through File in UTC.
 */
using System;
using System.IO;
using com.quavanex.v5jsystem.v5jsyenv;
using Xunit;

namespace V5JsyEnv.Tests
{
    public class FileServicesTests
    {
        [Fact]
        public void FileTimesAreSecondsSince1970()
        {
            string file = Path.GetTempFileName();
            try
            {
                // 86400 seconds is one day, so access becomes one day and modification two days
                // after the 1970 epoch, and utime must return 0.
                Assert.Equal(0, FILEServices.utime(file, 86400, 2 * 86400));
                Assert.Equal(new DateTime(1970, 1, 3, 0, 0, 0, DateTimeKind.Utc), File.GetLastWriteTimeUtc(file));
                Assert.Equal(2 * 86400, FILEServices.getLastModifTime(file));
                Assert.Equal(86400, FILEServices.getLastAccessTime(file));
            }
            finally
            {
                File.Delete(file);
            }
        }
    }
}
