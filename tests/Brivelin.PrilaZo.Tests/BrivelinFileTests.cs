/*
 * Checks the program's chunked file format. A file with a header signature and two data chunks is
 * written to memory, compressed or not, and read back, then saved to disk for the static helpers
 * that read the header, load one chunk or replace it. Damaged bytes, a too-short stream and an
 * undecodable image database must make the read return false rather than throw.
 */
using System;
using System.IO;
using System.Linq;
using Brivelin.PrilaZo.IO;
using Xunit;

public class BrivelinFileTests
{
    static readonly FourCC Doc = BrivelinChunkIDs.CYG_CHUNK_ID_DOC;
    static readonly FourCC Foil = BrivelinChunkIDs.CYG_CHUNK_ID_BFOIL;

    /// <summary>
    /// Write builds the same two-chunk file each time, a five-byte Doc chunk and a 200-byte Foil
    /// chunk, so later tests can find the bytes they damage by counting back from its end.
    /// </summary>
    static byte[] Write(bool compressed)
    {
        using (BrivelinFile file = new BrivelinFile())
        {
            file.Compressed = compressed;
            file.Header.Signature = BrivelinChunkIDs.CYG_CHUNK_ID_FILEHEAD;
            file.Chunks.Add(new FileChunk(Doc, new byte[] { 1, 2, 3, 4, 5 }));
            file.Chunks.Add(new FileChunk(Foil, new byte[200]));
            MemoryStream ms = new MemoryStream();
            Assert.True(file.Write(ms));
            return ms.ToArray();
        }
    }

    [Theory]
    [InlineData(true)]
    [InlineData(false)]
    public void ChunksAreWrittenAndReadBack(bool compressed)
    {
        byte[] data = Write(compressed);
        using (BrivelinFile file = new BrivelinFile())
        {
            Assert.True(file.Read(new MemoryStream(data)));
            Assert.Equal(2, file.Chunks.Count);
            Assert.Equal(new byte[] { 1, 2, 3, 4, 5 }, file.LocateChunk(Doc).ChunkData);
            Assert.Equal(200, file.LocateChunk(Foil).ChunkData.Length);
            // The header records the full written length, so it must match the byte count Write
            // produced in both modes.
            Assert.Equal(data.Length, file.Header.FileLength);
            Assert.Equal(BrivelinChunkIDs.CYG_CHUNK_ID_FILEHEAD, file.Header.Signature);
        }
    }

    [Fact]
    public void FileHelpersReadHeaderAndChunksOrRefuse()
    {
        string path = Path.Combine(Path.GetTempPath(), "PrilaZo" + Guid.NewGuid().ToString("N") + ".cyo");
        File.WriteAllBytes(path, Write(false));
        try
        {
            Assert.Equal(BrivelinChunkIDs.CYG_CHUNK_ID_FILEHEAD, BrivelinFile.ExtractHeader(path).Signature);
            Assert.Equal(new byte[] { 1, 2, 3, 4, 5 }, BrivelinFile.LoadChunkFromFile(path, Doc));
            // Replacing the Doc chunk with one byte leaves the chunk count at 2, so the data is
            // swapped rather than a chunk added.
            Assert.True(BrivelinFile.ReplaceChunkInFile(path, Doc, new byte[] { 9 }));
            using (BrivelinFile file = new BrivelinFile())
            {
                Assert.True(file.Read(path));
                Assert.Equal(new byte[] { 9 }, file.LocateChunk(Doc).ChunkData);
                Assert.Equal(2, file.Chunks.Count);
            }
        }
        finally
        {
            File.Delete(path);
        }
        // Once the file is gone, the helpers report failure as a null header and false instead of
        // throwing.
        Assert.Null(BrivelinFile.ExtractHeader(path));
        Assert.False(BrivelinFile.AddChunkToFile(path, Doc, new byte[1]));
    }

    [Fact]
    public void DamagedDataIsRefusedOrLeftUndecoded()
    {
        byte[] data = Write(false);
        byte[] chunkDamaged = (byte[])data.Clone();
        chunkDamaged[data.Length - 30] ^= 0xFF;    // inside the last data chunk: its CRC no longer fits
        // The file CRC the tail holds changed, with the tail chunk's own CRC mended: the file is
        // refused, and the chunks stay as read, header and tail included.
        int n = data.Length;
        data[n - 8] ^= 0xFF;
        // The recomputed CRC covers only the four altered bytes at n - 8 and is written over the
        // last four bytes.
        BitConverter.GetBytes(Crc32.Encode(new ArraySegment<byte>(data, n - 8, 4).ToArray(), 4)).CopyTo(data, n - 4);
        using (BrivelinFile file = new BrivelinFile())
        {
            Assert.False(file.Read(new MemoryStream(chunkDamaged)));
            Assert.False(file.Read(new MemoryStream(new byte[8])));
            Assert.False(file.Read(new MemoryStream(data)));
            Assert.Equal(4, file.Chunks.Count);
            Assert.Equal(BrivelinChunkIDs.CYG_CHUNK_ID_FILETAIL, file.Chunks[3].ChunkID);
        }
    }

    [Fact]
    public void AnImageDatabaseThatCannotBeDecodedFailsTheReadAndStaysEmpty()
    {
        string path = Path.Combine(Path.GetTempPath(), "PrilaZo" + Guid.NewGuid().ToString("N") + ".dat");
        using (BrivelinFile file = new BrivelinFile())
        {
            file.Header.Signature = BrivelinChunkIDs.CYG_CHUNK_ID_IMDB_FILEHEAD;
            // The chunk holds bytes the image database reader cannot decode; the read must fail
            // while ImageDatabase stays a non-null, empty collection.
            file.Chunks.Add(new FileChunk(BrivelinChunkIDs.CYG_CHUNK_ID_IMAGEDB, new byte[] { 4, 0, 0, 0, 1, 2, 3, 4 }));
            Assert.True(file.Write(path));
        }
        try
        {
            using (ImageDatabaseFile file = new ImageDatabaseFile())
            {
                Assert.False(file.Read(path));
                Assert.NotNull(file.ImageDatabase);
                Assert.Empty(file.ImageDatabase);
            }
        }
        finally
        {
            File.Delete(path);
        }
    }
}
