/*
 * Declares a font-name mapping surface whose Add, Clear and SearchPath members accept their
 * arguments and keep nothing, while FontNames yields null.
 */
using System.Collections;
using System.Collections.Generic;
using System.IO;

namespace Atalasoft.Imaging.Codec.Pdf {
	public class FontSubstitutionMap {
		public FontSubstitutionMap() { }
		public void Add(string fontName, string file) { }
		public void Add(string fontName, Stream stream) { }
		public void Clear() { }
		public ICollection FontNames { get { return null; } }
		public string SearchPath { set { } }
	}
}
