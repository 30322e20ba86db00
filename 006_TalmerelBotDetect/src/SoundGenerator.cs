/*
 * The constructor writes a complete 8-bit mono PCM WAV at 8000 Hz into a memory stream. The stream
 * holds a 44-byte header, then, for each character, a quarter-second sine tone followed by an
 * eighth-second silence.
 */
using System;
using System.IO;
namespace Talmerel.BotDetect
{
	/// <summary>
	/// Builds a WAV that plays the code: one short tone a character, its pitch set by the character
	/// </summary>
	internal class SoundGenerator
	{
		#region Constructors
		const int SampleRate = 8000;
		private MemoryStream _sound = new MemoryStream();

		public SoundGenerator(string code)
		{
			int toneLength  = SampleRate / 4;
			int pauseLength = SampleRate / 8;
			// One byte per sample, so a 5-character code gives 5 × (2000 + 1000) = 15000 data
			// bytes.
			int dataLength  = code.Length * (toneLength + pauseLength);

			//8 bit mono PCM header
			BinaryWriter writer = new BinaryWriter(_sound);
			writer.Write("RIFF".ToCharArray());
			writer.Write(36 + dataLength);
			writer.Write("WAVEfmt ".ToCharArray());
			writer.Write(16);
			writer.Write((short)1);
			writer.Write((short)1);
			writer.Write(SampleRate);
			writer.Write(SampleRate);
			writer.Write((short)1);
			writer.Write((short)8);
			writer.Write("data".ToCharArray());
			writer.Write(dataLength);

			foreach(char character in code)
			{
				// '0' gives 200 Hz, '9' gives 335 Hz, and 'A', 17 above '0', gives 455 Hz.
				double frequency = 200 + (character - '0') * 15;
				for(int i = 0; i < toneLength; i++)
					writer.Write((byte)(128 + 100 * Math.Sin(2 * Math.PI * frequency * i / SampleRate)));
				for(int i = 0; i < pauseLength; i++)
					writer.Write((byte)128);
			}
			writer.Flush();
		}
		#endregion

		#region Public Properties
		public MemoryStream Sound
		{
			get {return _sound;}
		}
		#endregion
	}
}
