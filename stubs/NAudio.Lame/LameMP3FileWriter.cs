// Stand-in for NAudio.Lame's LameMP3FileWriter (the NAudio.Lame package is not served): a Stream
// that takes PCM (16-bit or IEEE float) in the given WaveFormat and writes an MP3 file at the given
// bit rate. Like the package, it wraps the LAME encoder; here that is Debian's libmp3lame
// (package libmp3lame0).
using System;
using System.IO;
using System.Runtime.InteropServices;
using NAudio.Wave;

namespace NAudio.Lame
{
    /// <summary>ID3 tag data; the stand-in writes no tag.</summary>
    public class ID3TagData { }

    public class LameMP3FileWriter : Stream
    {
        const string Lib = "libmp3lame.so.0";
        [DllImport(Lib)] static extern IntPtr lame_init();
        [DllImport(Lib)] static extern int lame_set_in_samplerate(IntPtr g, int rate);
        [DllImport(Lib)] static extern int lame_set_num_channels(IntPtr g, int channels);
        [DllImport(Lib)] static extern int lame_set_brate(IntPtr g, int kbps);
        [DllImport(Lib)] static extern int lame_set_bWriteVbrTag(IntPtr g, int write);
        [DllImport(Lib)] static extern int lame_init_params(IntPtr g);
        [DllImport(Lib)] static extern int lame_encode_buffer(IntPtr g, short[] l, short[] r, int samples, byte[] mp3, int size);
        [DllImport(Lib)] static extern int lame_encode_buffer_interleaved(IntPtr g, short[] pcm, int samples, byte[] mp3, int size);
        [DllImport(Lib)] static extern int lame_encode_buffer_ieee_float(IntPtr g, float[] l, float[] r, int samples, byte[] mp3, int size);
        [DllImport(Lib)] static extern int lame_encode_buffer_interleaved_ieee_float(IntPtr g, float[] pcm, int samples, byte[] mp3, int size);
        [DllImport(Lib)] static extern int lame_encode_flush(IntPtr g, byte[] mp3, int size);
        [DllImport(Lib)] static extern int lame_close(IntPtr g);

        readonly Stream output;
        readonly WaveFormat format;
        IntPtr lame;
        byte[] mp3 = new byte[0];

        public LameMP3FileWriter(string outFileName, WaveFormat format, int bitRate, ID3TagData id3 = null)
        {
            bool pcm16 = format.Encoding == WaveFormatEncoding.Pcm && format.BitsPerSample == 16;
            bool float32 = format.Encoding == WaveFormatEncoding.IeeeFloat && format.BitsPerSample == 32;
            if (!(pcm16 || float32) || format.Channels > 2)
                throw new ArgumentException("Only 16-bit PCM or 32-bit IEEE float audio, mono or stereo, can be encoded", nameof(format));
            this.format = format;
            lame = lame_init();
            lame_set_in_samplerate(lame, format.SampleRate);
            lame_set_num_channels(lame, format.Channels);
            lame_set_brate(lame, bitRate);
            lame_set_bWriteVbrTag(lame, 0);
            if (lame_init_params(lame) < 0)
                throw new ArgumentException("LAME refused the format or bit rate");
            output = File.Create(outFileName);
        }

        public override void Write(byte[] buffer, int offset, int count)
        {
            // Any bytes past the last whole sample frame of a call are dropped here, unlike
            // NAudio.Lame, which buffers its input and carries such bytes into the next Write.
            int samples = count / format.BlockAlign;
            if (samples == 0) return;
            if (mp3.Length < samples * 5 / 4 + 7200) mp3 = new byte[samples * 5 / 4 + 7200];
            int n;
            if (format.Encoding == WaveFormatEncoding.IeeeFloat)
            {
                var pcm = new float[samples * format.Channels];
                Buffer.BlockCopy(buffer, offset, pcm, 0, pcm.Length * 4);
                n = format.Channels == 1 ? lame_encode_buffer_ieee_float(lame, pcm, pcm, samples, mp3, mp3.Length)
                                         : lame_encode_buffer_interleaved_ieee_float(lame, pcm, samples, mp3, mp3.Length);
            }
            else
            {
                var pcm = new short[samples * format.Channels];
                Buffer.BlockCopy(buffer, offset, pcm, 0, pcm.Length * 2);
                n = format.Channels == 1 ? lame_encode_buffer(lame, pcm, pcm, samples, mp3, mp3.Length)
                                         : lame_encode_buffer_interleaved(lame, pcm, samples, mp3, mp3.Length);
            }
            if (n < 0) throw new IOException("LAME encoding failed: " + n);
            output.Write(mp3, 0, n);
        }

        protected override void Dispose(bool disposing)
        {
            if (lame != IntPtr.Zero)
            {
                var tail = new byte[7200];
                int n = lame_encode_flush(lame, tail, tail.Length);
                if (n > 0) output.Write(tail, 0, n);
                lame_close(lame);
                lame = IntPtr.Zero;
                output.Dispose();
            }
            base.Dispose(disposing);
        }

        public override bool CanRead => false;
        public override bool CanSeek => false;
        public override bool CanWrite => true;
        public override long Length => output.Length;
        public override long Position { get => output.Position; set => throw new NotSupportedException(); }
        public override void Flush() => output.Flush();
        public override int Read(byte[] buffer, int offset, int count) => throw new NotSupportedException();
        public override long Seek(long offset, SeekOrigin origin) => throw new NotSupportedException();
        public override void SetLength(long value) => throw new NotSupportedException();
    }
}
