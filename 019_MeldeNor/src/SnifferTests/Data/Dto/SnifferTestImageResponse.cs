/*
 * Carries one test's Id together with the raw bytes of its image.
 */
namespace MeldeNor.SnifferTests.Data.Dto
{
    public class SnifferTestImageResponse
    {
        public long TestId;

        public byte[] TestImageBytes;
    }
}
