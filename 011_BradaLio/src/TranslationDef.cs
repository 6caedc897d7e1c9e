/*
 * Holds one source text with its English and Spanish translations. Lists of it are sorted by the
 * source text alone but compared for equality on all three strings.
 */
using System;

namespace BradaLio
{
	class TranslationDef: IComparable<TranslationDef>,IEquatable<TranslationDef>
	{
		private string _original;
		public string Original
		{
			get
			{
				return _original;
			}

			set
			{
				_original = value;
			}
		}

		private string _en;
		public string EN
		{
			get
			{
				return _en;
			}

			set
			{
				_en = value;
			}
		}

		private string _es;
		public string ES
		{
			get
			{
				return _es;
			}

			set
			{
				_es = value;
			}
		}

		public TranslationDef(string Original, string EN = "", string ES = "")
		{
			this.Original = Original;
			this.EN = EN;
			this.ES = ES;
		}

		public int CompareTo(TranslationDef other)
		{
			return this.Original.CompareTo(other.Original);
		}
		/// <summary>
		/// List.Contains and List.Remove use this method through IEquatable, which is what
		/// deduplicates the collected texts.
		/// </summary>
		public bool Equals(TranslationDef other)
		{
			return this.Original == other.Original & this.EN == other.EN & this.ES == other.ES;
		}
	}
}
