' Maps file extensions to MIME content types, and content types back to extensions, using one
' fixed in-memory table of type and extension pairs. An instance wraps a FileInfo that the
' constructor checks. Its CadenaMime and MimeTypes properties hand that file to the Shared
' GetMimeType and GetMimeTypes. GetMimeTypes lowercases the extension and scans every table row,
' collecting each match in table order, and GetMimeType keeps the first one, so row order decides
' the primary type when an extension is listed under several types. GetExtensionAsignada runs the
' reverse scan by type. It returns an empty list when nothing matches, whereas the extension
' lookups throw.
Imports System.Globalization

Namespace Util.Net
    ''' <summary>
    ''' Holds one file and answers content-type questions about it, backed by a shared table. The
    ''' instance lookups (CadenaMime, MimeTypes) scan the table on every access and cache nothing.
    ''' The Shared functions can be used without an instance.
    ''' </summary>
    <Serializable()> _
     Friend Class MimeType
        Implements IDisposable

#Region " Variables miembro "

        ''' <summary>
        ''' Set only by the constructor, after its checks pass, so it is non-Nothing with a
        ''' non-empty extension until Dispose clears it. Extension, CadenaMime and MimeTypes read it
        ''' without a Nothing check, so use them only before Dispose.
        ''' </summary>
        Private campoNombreFicheroFileInfo As System.IO.FileInfo = Nothing
        ''' <summary>
        ''' False until the first call to Dispose(Boolean), which sets it before doing anything else
        ''' so that later calls do nothing; IsDisposed exposes it.
        ''' </summary>
        Private _disposedValue As Boolean

        ''' <summary>
        ''' Each row is {MIME type, extension}: column 0 holds the type and column 1 the extension
        ''' with its leading dot, both lowercase. GetMimeTypes compares column 1 against a
        ''' lowercased FileInfo.Extension, which includes the dot, and GetExtensionAsignada compares
        ''' column 0 against a lowercased type, so an entry added in upper case or without the dot
        ''' would never match. Row order matters: ".zip" appears under application/x-compressed,
        ''' application/x-zip-compressed, application/zip and multipart/x-zip, in that order, so
        ''' GetMimeType returns "application/x-compressed" for "a.zip". Moving rows changes that
        ''' answer.
        ''' </summary>
        Private Shared _matrizMimes(,) As String = New String(,) {{"application/acad", ".dwg"}, {"application/arj", ".arj"}, _
                                                                   {"application/base64", ".mm"}, {"application/base64", ".mme"}, _
                                                                   {"application/binhex", ".hqx"}, {"application/binhex4", ".hqx"}, {"application/book", ".boo"}, {"application/book", ".book"}, _
                                                                   {"application/cdf", ".cdf"}, {"application/clariscad", ".ccad"}, {"application/commonground", ".dp"}, _
                                                                   {"application/drafting", ".drw"}, {"application/dsptype", ".tsp"}, {"application/dxf", ".dxf"}, _
                                                                   {"application/envoy", ".evy"}, {"application/excel", ".xl"}, {"application/excel", ".xla"}, {"application/excel", ".xlb"}, {"application/excel", ".xlc"}, {"application/excel", ".xld"}, {"application/excel", ".xlk"}, {"application/excel", ".xll"}, {"application/excel", ".xlm"}, {"application/excel", ".xls"}, {"application/excel", ".xlt"}, {"application/excel", ".xlv"}, {"application/excel", ".xlw"}, _
                                                                   {"application/fractals", ".fif"}, {"application/freeloader", ".frl"}, {"application/futuresplash", ".spl"}, _
                                                                   {"application/gnutar", ".tgz"}, {"application/groupwise", ".vew"}, _
                                                                   {"application/hlp", ".hlp"}, {"application/hta", ".hta"}, {"application/i-deas", ".unv"}, {"application/iges", ".iges"}, {"application/iges", ".igs"}, {"application/inf", ".inf"}, _
                                                                   {"application/java", ".class"}, {"application/java-byte-code", ".class"}, _
                                                                   {"application/lha", ".lha"}, {"application/lzx", ".lzx"}, _
                                                                   {"application/mac-binary", ".bin"}, {"application/mac-binhex", ".hqx"}, {"application/mac-binhex40", ".hqx"}, {"application/mac-compactpro", ".cpt"}, {"application/macbinary", ".bin"}, {"application/marc", ".mrc"}, {"application/mbedlet", ".mbd"}, {"application/mcad", ".mcd"}, {"application/mime", ".aps"}, {"application/mspowerpoint", ".pot"}, {"application/mspowerpoint", ".pps"}, {"application/mspowerpoint", ".ppt"}, {"application/mspowerpoint", ".ppz"}, {"application/msword", ".doc"}, {"application/msword", ".docx"}, {"application/msword", ".dot"}, {"application/msword", ".w6w"}, {"application/msword", ".wiz"}, {"application/msword", ".word"}, {"application/mswrite", ".wri"}, _
                                                                   {"application/netmc", ".mcp"}, _
                                                                   {"application/octet-stream", ".a"}, {"application/octet-stream", ".arc"}, {"application/octet-stream", ".arj"}, {"application/octet-stream", ".bin"}, {"application/octet-stream", ".com"}, {"application/octet-stream", ".dump"}, {"application/octet-stream", ".exe"}, {"application/octet-stream", ".lha"}, {"application/octet-stream", ".lhx"}, {"application/octet-stream", ".lzh"}, {"application/octet-stream", ".lzx"}, {"application/octet-stream", ".o"}, {"application/octet-stream", ".psd"}, {"application/octet-stream", ".save"}, {"application/octet-stream", ".uu"}, {"application/octet-stream", ".zoo"}, _
                                                                   {"application/oda", ".oda"}, _
                                                                   {"application/pdf", ".pdf"}, {"application/pkcs-12", ".p12"}, {"application/pkcs-crl", ".crl"}, {"application/pkcs10", ".p10"}, {"application/pkcs7-mime", ".p7c"}, {"application/pkcs7-mime", ".p7m"}, {"application/pkcs7-signature", ".p7s"}, {"application/pkix-cert", ".cer"}, {"application/pkix-cert", ".crt"}, {"application/pkix-crl", ".crl"}, {"application/plain", ".text"}, {"application/postscript", ".ai"}, {"application/postscript", ".eps"}, {"application/postscript", ".ps"}, {"application/powerpoint", ".ppt"}, {"application/pro_eng", ".part"}, {"application/pro_eng", ".prt"}, _
                                                                   {"application/ringing-tones", ".rng"}, {"application/rtf", ".rtf"}, {"application/rtf", ".rtx"}, _
                                                                   {"application/sdp", ".sdp"}, {"application/sea", ".sea"}, {"application/set", ".set"}, {"application/sla", ".stl"}, {"application/smil", ".smi"}, {"application/smil", ".smil"}, {"application/solids", ".sol"}, {"application/sounder", ".sdr"}, {"application/step", ".step"}, {"application/step", ".stp"}, {"application/streamingmedia", ".ssm"}, _
                                                                   {"application/toolbook", ".tbk"}, {"application/vda", ".vda"}, _
                                                                   {"application/vnd.fdf", ".fdf"}, {"application/vnd.hp-hpgl", ".hgl"}, {"application/vnd.hp-hpgl", ".hpg"}, {"application/vnd.hp-hpgl", ".hpgl"}, {"application/vnd.hp-pcl", ".pcl"}, {"application/vnd.ms-excel", ".xlb"}, {"application/vnd.ms-excel", ".xlc"}, {"application/vnd.ms-excel", ".xll"}, {"application/vnd.ms-excel", ".xlm"}, {"application/vnd.ms-excel", ".xls"}, {"application/vnd.ms-excel", ".xlw"}, {"application/vnd.ms-pki.certstore", ".sst"}, {"application/vnd.ms-pki.pko", ".pko"}, {"application/vnd.ms-pki.seccat", ".cat"}, {"application/vnd.ms-pki.stl", ".stl"}, {"application/vnd.ms-powerpoint", ".pot"}, {"application/vnd.ms-powerpoint", ".ppa"}, {"application/vnd.ms-powerpoint", ".pps"}, {"application/vnd.ms-powerpoint", ".ppt"}, {"application/vnd.ms-powerpoint", ".pwz"}, {"application/vnd.ms-project", ".mpp"}, _
                                                                   {"application/vnd.nokia.configuration-message", ".ncm"}, {"application/vnd.nokia.ringing-tone", ".rng"}, _
                                                                   {"application/vnd.openxmlformats-package.core-properties+xml", ".psmdcp"}, {"application/vnd.openxmlformats-package.relationships+xml", ".rels"}, _
                                                                   {"application/vnd.rn-realmedia", ".rm"}, {"application/vnd.rn-realplayer", ".rnx"}, _
                                                                   {"application/vnd.wap.wmlc", ".wmlc"}, {"application/vnd.wap.wmlscriptc", ".wmls"}, {"application/vnd.xara", ".web"}, {"application/vocaltec-media-desc", ".vmd"}, {"application/vocaltec-media-file", ".vmf"}, {"application/wordperfect", ".wp"}, {"application/wordperfect", ".wp5"}, {"application/wordperfect", ".wp6"}, {"application/wordperfect", ".wpd"}, {"application/wordperfect6.0", ".w60"}, {"application/wordperfect6.0", ".wp5"}, {"application/wordperfect6.1", ".w61"}, {"application/x-123", ".wk1"}, {"application/x-aim", ".aim"}, {"application/x-authorware-bin", ".aab"}, {"application/x-authorware-map", ".aam"}, {"application/x-authorware-seg", ".aas"}, {"application/x-bcpio", ".bcpi"}, {"application/x-binary", ".bin"}, {"application/x-binhex40", ".hqx"}, {"application/x-bsh", ".bsh"}, {"application/x-bsh", ".sh"}, {"application/x-bsh", ".shar"}, {"application/x-bytecode.elisp", ".elc"}, {"application/x-bytecode.python", ".pyc"}, {"application/x-bzip", ".bz"}, {"application/x-bzip2", ".boz"}, {"application/x-bzip2", ".bz2"}, _
                                                                   {"application/x-cdf", ".cdf"}, {"application/x-cdlink", ".vcd"}, {"application/x-chat", ".cha"}, {"application/x-chat", ".chat"}, {"application/x-cmu-raster", ".ras"}, {"application/x-cocoa", ".cco"}, {"application/x-compactpro", ".cpt"}, {"application/x-compress", ".z"}, {"application/x-compressed", ".7"}, {"application/x-compressed", ".gz"}, {"application/x-compressed", ".tgz"}, {"application/x-compressed", ".z"}, {"application/x-compressed", ".zip"}, {"application/x-conference", ".nsc"}, {"application/x-cpio", ".cpio"}, {"application/x-cpt", ".cpt"}, {"application/x-csh", ".csh"}, {"application/x-deepv", ".deep"}, {"application/x-director", ".dcr"}, {"application/x-director", ".dir"}, {"application/x-director", ".dxr"}, {"application/x-dvi", ".dvi"}, {"application/x-elc", ".elc"}, {"application/x-envoy", ".env"}, {"application/x-envoy", ".evy"}, {"application/x-esrehber", ".es"}, {"application/x-excel", ".xla"}, {"application/x-excel", ".xlb"}, {"application/x-excel", ".xlc"}, {"application/x-excel", ".xld"}, {"application/x-excel", ".xlk"}, {"application/x-excel", ".xll"}, {"application/x-excel", ".xlm"}, {"application/x-excel", ".xls"}, {"application/x-excel", ".xlt"}, {"application/x-excel", ".xlv"}, {"application/x-excel", ".xlw"}, _
                                                                   {"application/x-frame", ".mif"}, {"application/x-freelance", ".pre"}, _
                                                                   {"application/x-gsp", ".gsp"}, {"application/x-gss", ".gss"}, {"application/x-gtar", ".gtar"}, {"application/x-gzip", ".gz"}, {"application/x-gzip", ".gzip"}, _
                                                                   {"application/x-hdf", ".hdf"}, {"application/x-helpfile", ".help"}, {"application/x-helpfile", ".hlp"}, {"application/x-httpd-imap", ".imap"}, {"application/x-ima", ".ima"}, {"application/x-internett-signup", ".ins"}, {"application/x-inventor", ".iv"}, {"application/x-ip2", ".ip"}, {"application/x-java-class", ".class"}, {"application/x-java-commerce", ".jcm"}, {"application/x-javascript", ".js"}, {"application/x-koan", ".skd"}, {"application/x-koan", ".skm"}, {"application/x-koan", ".skp"}, {"application/x-koan", ".skt"}, {"application/x-ksh", ".ksh"}, {"application/x-latex", ".late"}, {"application/x-latex", ".ltx"}, {"application/x-lha", ".lha"}, {"application/x-lisp", ".lsp"}, {"application/x-livescreen", ".ivy"}, {"application/x-lotus", ".wq1"}, {"application/x-lotusscreencam", ".scm"}, {"application/x-lzh", ".lzh"}, {"application/x-lzx", ".lzx"}, _
                                                                   {"application/x-mac-binhex40", ".hqx"}, {"application/x-macbinary", ".bin"}, {"application/x-magic-cap-package-1.0", ".mc$"}, {"application/x-mathcad", ".mcd"}, {"application/x-meme", ".mm"}, {"application/x-midi", ".mid"}, {"application/x-midi", ".midi"}, {"application/x-mif", ".mif"}, {"application/x-mix-transfer", ".nix"}, {"application/x-mplayer2", ".asx"}, {"application/x-msexcel", ".xla"}, {"application/x-msexcel", ".xls"}, {"application/x-msexcel", ".xlw"}, {"application/x-mspowerpoint", ".ppt"}, _
                                                                   {"application/x-navi-animation", ".ani"}, {"application/x-navidoc", ".nvd"}, {"application/x-navimap", ".map"}, {"application/x-navistyle", ".stl"}, {"application/x-netcdf", ".cdf"}, {"application/x-netcdf", ".nc"}, {"application/x-newton-compatible-pkg", ".pkg"}, {"application/x-nokia-9000-communicator-add-on-softw", ".aos"}, {"application/x-omc", ".omc"}, {"application/x-omcdatamaker", ".omcd"}, {"application/x-omcregerator", ".omcr"}, _
                                                                   {"application/x-pagemaker", ".pm4"}, {"application/x-pagemaker", ".pm5"}, {"application/x-pcl", ".pcl"}, {"application/x-pixclscript", ".plx"}, {"application/x-pkcs10", ".p10"}, {"application/x-pkcs12", ".p12"}, {"application/x-pkcs7-certificates", ".spc"}, {"application/x-pkcs7-certreqresp", ".p7r"}, {"application/x-pkcs7-mime", ".p7c"}, {"application/x-pkcs7-mime", ".p7m"}, {"application/x-pkcs7-signature", ".p7a"}, {"application/x-pointplus", ".css"}, {"application/x-portable-anymap", ".pnm"}, {"application/x-project", ".mpc"}, {"application/x-project", ".mpt"}, {"application/x-project", ".mpv"}, {"application/x-project", ".mpx"}, {"application/x-qpro", ".wb1"}, {"application/x-rtf", ".rtf"}, {"application/x-sdp", ".sdp"}, {"application/x-sea", ".sea"}, {"application/x-seelogo", ".sl"}, {"application/x-sh", ".sh"}, {"application/x-shar", ".sh"}, {"application/x-shar", ".shar"}, {"application/x-shockwave-flash", ".swf"}, {"application/x-sit", ".sit"}, {"application/x-sprite", ".spr"}, {"application/x-sprite", ".spri"}, {"application/x-stuffit", ".sit"}, {"application/x-sv4cpio", ".sv4c"}, {"application/x-sv4crc", ".sv4c"}, {"application/x-tar", ".tar"}, {"application/x-tbook", ".sbk"}, {"application/x-tbook", ".tbk"}, {"application/x-tcl", ".tcl"}, {"application/x-tex", ".tex"}, {"application/x-texinfo", ".texi"}, {"application/x-texinfo", ".info"}, {"application/x-troff", ".roff"}, {"application/x-troff", ".t"}, {"application/x-troff", ".tr"}, {"application/x-troff-man", ".man"}, {"application/x-troff-me", ".me"}, {"application/x-troff-ms", ".ms"}, {"application/x-troff-msvideo", ".avi"}, {"application/x-ustar", ".usta"}, _
                                                                   {"application/x-visio", ".vsd"}, {"application/x-visio", ".vst"}, {"application/x-visio", ".vsw"}, {"application/x-vnd.audioexplosion.mzz", ".mzz"}, {"application/x-vnd.ls-xpix", ".xpix"}, {"application/x-vrml", ".vrml"}, {"application/x-wais-source", ".src"}, {"application/x-wais-source", ".wsrc"}, {"application/x-winhelp", ".hlp"}, {"application/x-wintalk", ".wtk"}, {"application/x-world", ".svr"}, {"application/x-world", ".wrl"}, {"application/x-wpwin", ".wpd"}, {"application/x-wri", ".wri"}, {"application/x-x509-ca-cert", ".cer"}, {"application/x-x509-ca-cert", ".crt"}, {"application/x-x509-ca-cert", ".der"}, {"application/x-x509-user-cert", ".crt"}, _
                                                                   {"application/x-zip-compressed", ".zip"}, {"application/x-zip-compressed", ".package"}, {"application/xml", ".xml"}, {"application/zip", ".zip"}, _
                                                                   {"audio/aiff", ".aif"}, {"audio/aiff", ".aifc"}, {"audio/aiff", ".aiff"}, {"audio/basic", ".au"}, {"audio/basic", ".snd"}, {"audio/it", ".it"}, _
                                                                   {"audio/make", ".funk"}, {"audio/make", ".my"}, {"audio/make", ".pfun"}, {"audio/make.my.funk", ".pfun"}, {"audio/mid", ".rmi"}, {"audio/midi", ".kar"}, {"audio/midi", ".mid"}, {"audio/midi", ".midi"}, {"audio/mod", ".mod"}, {"audio/mpeg", ".m2a"}, {"audio/mpeg", ".mp2"}, {"audio/mpeg", ".mpa"}, {"audio/mpeg", ".mpg"}, {"audio/mpeg", ".mpga"}, {"audio/mpeg3", ".mp3"}, {"audio/mp4", ".mpeg-4"}, {"audio/mp4", ".mpeg4"}, {"audio/mp4", ".mp4"}, {"audio/nspaudio", ".la"}, {"audio/nspaudio", ".lma"}, {"audio/s3m", ".s3m"}, {"audio/tsp-audio", ".tsi"}, {"audio/tsplayer", ".tsp"}, {"audio/vnd.qcelp", ".qcp"}, {"audio/voc", ".voc"}, {"audio/voxware", ".vox"}, {"audio/wav", ".wav"}, {"audio/x-adpcm", ".snd"}, {"audio/x-aiff", ".aif"}, {"audio/x-aiff", ".aifc"}, {"audio/x-aiff", ".aiff"}, {"audio/x-au", ".au"}, {"audio/x-gsm", ".gsd"}, {"audio/x-gsm", ".gsm"}, {"audio/x-jam", ".jam"}, {"audio/x-liveaudio", ".lam"}, {"audio/x-mid", ".mid"}, {"audio/x-mid", ".midi"}, {"audio/x-midi", ".mid"}, {"audio/x-midi", ".midi"}, {"audio/x-mod", ".mod"}, {"audio/x-mpeg", ".mp2"}, {"audio/x-mpeg-3", ".mp3"}, {"audio/x-mpequrl", ".m3u"}, {"audio/x-nspaudio", ".la"}, {"audio/x-nspaudio", ".lma"}, {"audio/x-pn-realaudio", ".ra"}, {"audio/x-pn-realaudio", ".ram"}, {"audio/x-pn-realaudio", ".rm"}, {"audio/x-pn-realaudio", ".rmm"}, {"audio/x-pn-realaudio", ".rmp"}, {"audio/x-pn-realaudio-plugin", ".ra"}, {"audio/x-pn-realaudio-plugin", ".rmp"}, {"audio/x-pn-realaudio-plugin", ".rpm"}, {"audio/x-psid", ".sid"}, {"audio/x-realaudio", ".ra"}, {"audio/x-twinvq", ".vqf"}, {"audio/x-twinvq-plugin", ".vqe"}, {"audio/x-twinvq-plugin", ".vql"}, {"audio/x-vnd.audioexplosion.mjuicemediafile", ".mjf"}, {"audio/x-voc", ".voc"}, {"audio/x-wav", ".wav"}, {"audio/xm", ".xm"}, _
                                                                   {"chemical/x-pdb", ".pdb"}, {"chemical/x-pdb", ".xyz"}, _
                                                                   {"drawing/x-dwf", ".dwf"}, _
                                                                   {"i-world/i-vrml", ".ivr"}, _
                                                                   {"image/bmp", ".bm"}, {"image/bmp", ".bmp"}, {"image/cmu-raster", ".ras"}, {"image/cmu-raster", ".rast"}, {"image/fif", ".fif"}, {"image/florian", ".flo"}, {"image/florian", ".turb"}, {"image/g3fax", ".g3"}, {"image/gif", ".gif"}, {"image/ief", ".ief"}, {"image/ief", ".iefs"}, {"image/jpeg", ".jfif"}, {"image/jpeg", ".jpe"}, {"image/jpeg", ".jpeg"}, {"image/jpeg", ".jpg"}, {"image/jutvision", ".jut"}, {"image/naplps", ".nap"}, {"image/naplps", ".napl"}, {"image/pict", ".pic"}, {"image/pict", ".pict"}, {"image/pjpeg", ".jfif"}, {"image/pjpeg", ".jpe"}, {"image/pjpeg", ".jpeg"}, {"image/pjpeg", ".jpg"}, {"image/png", ".png"}, {"image/png", ".x-pn"}, {"image/tiff", ".tif"}, {"image/tiff", ".tiff"}, {"image/vasa", ".mcf"}, {"image/vnd.dwg", ".dwg"}, {"image/vnd.dwg", ".dxf"}, {"image/vnd.dwg", ".svf"}, {"image/vnd.fpx", ".fpx"}, {"image/vnd.net-fpx", ".fpx"}, {"image/vnd.rn-realflash", ".rf"}, {"image/vnd.rn-realpix", ".rp"}, {"image/vnd.wap.wbmp", ".wbmp"}, {"image/vnd.xiff", ".xif"}, {"image/x-cmu-raster", ".ras"}, {"image/x-dwg", ".dwg"}, {"image/x-dwg", ".dxf"}, {"image/x-dwg", ".svf"}, {"image/x-icon", ".ico"}, {"image/x-jg", ".art"}, {"image/x-jps", ".jps"}, {"image/x-niff", ".nif"}, {"image/x-niff", ".niff"}, {"image/x-pcx", ".pcx"}, {"image/x-pict", ".pct"}, {"image/x-portable-anymap", ".pnm"}, {"image/x-portable-bitmap", ".pbm"}, {"image/x-portable-graymap", ".pgm"}, {"image/x-portable-greymap", ".pgm"}, {"image/x-portable-pixmap", ".ppm"}, {"image/x-quicktime", ".qif"}, {"image/x-quicktime", ".qti"}, {"image/x-quicktime", ".qtif"}, {"image/x-rgb", ".rgb"}, {"image/x-tiff", ".tif"}, {"image/x-tiff", ".tiff"}, {"image/x-windows-bmp", ".bmp"}, {"image/x-xbitmap", ".xbm"}, {"image/x-xbm", ".xbm"}, {"image/x-xpixmap", ".pm"}, {"image/x-xpixmap", ".xpm"}, {"image/x-xwd", ".xwd"}, {"image/x-xwindowdump", ".xwd"}, {"image/xbm", ".xbm"}, {"image/xpm", ".xpm"}, _
                                                                   {"message/rfc822", ".mht"}, {"message/rfc822", ".mhtm"}, {"message/rfc822", ".mime"}, _
                                                                   {"model/iges", ".iges"}, {"model/iges", ".igs"}, {"model/vnd.dwf", ".dwf"}, {"model/vrml", ".vrml"}, {"model/vrml", ".wrl"}, {"model/vrml", ".wrz"}, {"model/x-pov", ".pov"}, _
                                                                   {"multipart/x-gzip", ".gzip"}, {"multipart/x-ustar", ".usta"}, {"multipart/x-zip", ".zip"}, {"multipart/x-zip", ".db"}, {"multipart/x-zip-compressed", ".package"}, _
                                                                   {"music/crescendo", ".mid"}, {"music/crescendo", ".midi"}, {"music/x-karaoke", ".kar"}, _
                                                                   {"paleovu/x-pv", ".pvu"}, _
                                                                   {"text/asp", ".asp"}, {"text/css", ".css"}, {"text/html", ".acgi"}, {"text/html", ".htm"}, {"text/html", ".html"}, {"text/html", ".htx"}, {"text/html", ".shtm"}, {"text/mcf", ".mcf"}, {"text/pascal", ".pas"}, {"text/plain", ".c"}, {"text/plain", ".c++"}, {"text/plain", ".cc"}, {"text/plain", ".com"}, {"text/plain", ".conf"}, {"text/plain", ".cxx"}, {"text/plain", ".def"}, {"text/plain", ".f"}, {"text/plain", ".f90"}, {"text/plain", ".for"}, {"text/plain", ".g"}, {"text/plain", ".h"}, {"text/plain", ".hh"}, {"text/plain", ".idc"}, {"text/plain", ".jav"}, {"text/plain", ".java"}, {"text/plain", ".list"}, {"text/plain", ".log"}, {"text/plain", ".lst"}, {"text/plain", ".m"}, {"text/plain", ".mar"}, {"text/plain", ".pl"}, {"text/plain", ".sdml"}, {"text/plain", ".text"}, {"text/plain", ".txt"}, {"text/richtext", ".rt"}, {"text/richtext", ".rtf"}, {"text/richtext", ".rtx"}, {"text/scriplet", ".wsc"}, {"text/sgml", ".sgm"}, {"text/sgml", ".sgml"}, {"text/tab-separated-values", ".tsv"}, {"text/uri-list", ".uni"}, {"text/uri-list", ".unis"}, {"text/uri-list", ".uri"}, {"text/uri-list", ".uris"}, {"text/vnd.abc", ".abc"}, {"text/vnd.fmi.flexstor", ".flx"}, {"text/vnd.rn-realtext", ".rt"}, {"text/vnd.wap.wml", ".wml"}, {"text/vnd.wap.wmlscript", ".wmls"}, {"text/webviewhtml", ".htt"}, {"text/x-asm", ".asm"}, {"text/x-asm", ".s"}, {"text/x-audiosoft-intra", ".aip"}, {"text/x-c", ".c"}, {"text/x-c", ".cc"}, {"text/x-c", ".cpp"}, {"text/x-component", ".htc"}, {"text/x-fortran", ".f"}, {"text/x-fortran", ".f77"}, {"text/x-fortran", ".f90"}, {"text/x-fortran", ".for"}, {"text/x-h", ".h"}, {"text/x-h", ".hh"}, {"text/x-java-source", ".jav"}, {"text/x-java-source", ".java"}, {"text/x-la-asf", ".lsx"}, {"text/x-m", ".m"}, {"text/x-pascal", ".p"}, {"text/x-script", ".hlb"}, {"text/x-script.csh", ".csh"}, {"text/x-script.elisp", ".el"}, {"text/x-script.guile", ".scm"}, {"text/x-script.ksh", ".ksh"}, {"text/x-script.lisp", ".lsp"}, {"text/x-script.perl", ".pl"}, {"text/x-script.perl-module", ".pm"}, {"text/x-script.phyton", ".py"}, {"text/x-script.rexx", ".rexx"}, {"text/x-script.scheme", ".scm"}, {"text/x-script.sh", ".sh"}, {"text/x-script.tcl", ".tcl"}, {"text/x-script.tcsh", ".tcsh"}, {"text/x-script.zsh", ".zsh"}, {"text/x-server-parsed-html", ".shtm"}, {"text/x-server-parsed-html", ".ssi"}, {"text/x-setext", ".etx"}, {"text/x-sgml", ".sgm"}, {"text/x-sgml", ".sgml"}, {"text/x-speech", ".spc"}, {"text/x-speech", ".talk"}, {"text/x-uil", ".uil"}, {"text/x-uuencode", ".uu"}, {"text/x-uuencode", ".uue"}, {"text/x-vcalendar", ".vcs"}, {"text/xml", ".xml"}, _
                                                                   {"video/animaflex", ".afl"}, {"video/avi", ".avi"}, {"video/avs-video", ".avs"}, {"video/dl", ".dl"}, {"video/fli", ".fli"}, {"video/gl", ".gl"}, {"video/mpeg", ".m1v"}, {"video/mpeg", ".m2v"}, {"video/mpeg", ".mp2"}, {"video/mpeg", ".mp3"}, {"video/mpeg", ".mpa"}, {"video/mpeg", ".mpe"}, {"video/mpeg", ".mpeg"}, {"video/mpeg", ".mpg"}, {"video/msvideo", ".avi"}, {"video/quicktime", ".moov"}, {"video/quicktime", ".mov"}, {"video/quicktime", ".qt"}, {"video/vdo", ".vdo"}, {"video/vivo", ".viv"}, {"video/vivo", ".vivo"}, {"video/vnd.rn-realvideo", ".rv"}, {"video/vnd.vivo", ".viv"}, {"video/vnd.vivo", ".vivo"}, {"video/vosaic", ".vos"}, {"video/x-amt-demorun", ".xdr"}, {"video/x-amt-showrun", ".xsr"}, {"video/x-atomic3d-feature", ".fmf"}, {"video/x-dl", ".dl"}, {"video/x-dv", ".dif"}, {"video/x-dv", ".dv"}, {"video/x-fli", ".fli"}, {"video/x-gl", ".gl"}, {"video/x-isvideo", ".isu"}, {"video/x-motion-jpeg", ".mjpg"}, {"video/x-mpeg", ".mp2"}, {"video/x-mpeg", ".mp3"}, {"video/x-mpeq2a", ".mp2"}, {"video/x-ms-asf", ".asf"}, {"video/x-ms-asf", ".asx"}, {"video/x-ms-asf-plugin", ".asx"}, {"video/x-msvideo", ".avi"}, {"video/x-qtc", ".qtc"}, {"video/x-scm", ".scm"}, {"video/x-sgi-movie", ".movi"}, {"video/x-sgi-movie", ".mv"}, _
                                                                   {"windows/metafile", ".wmf"}, {"www/mime", ".mime"}, _
                                                                   {"x-conference/x-cooltalk", ".ice"}, _
                                                                   {"x-music/x-midi", ".mid"}, {"x-music/x-midi", ".midi"}, _
                                                                   {"x-world/x-3dmf", ".3dm"}, {"x-world/x-3dmf", ".3dmf"}, {"x-world/x-3dmf", ".qd3"}, {"x-world/x-3dmf", ".qd3d"}, {"x-world/x-svr", ".svr"}, {"x-world/x-vrml", ".vrml"}, {"x-world/x-vrml", ".wrl"}, {"x-world/x-vrml", ".wrz"}, {"x-world/x-vrt", ".vrt"}, _
                                                                   {"xgl/drawing", ".xgz"}, {"xgl/movie", ".xmz"}}

#End Region

#Region " Constructores "

        ''' <summary>
        ''' Rejects Nothing and files without an extension up front. It does not check that the
        ''' extension is in the table. An unknown extension only surfaces later, as a
        ''' FormatException from CadenaMime or MimeTypes.
        ''' </summary>
        Public Sub New(ByVal paramNombreFicheroFileInfo As System.IO.FileInfo)
            ' The Nothing check comes first because the next test reads .Extension on the argument
            ' and would otherwise fail with a NullReferenceException instead of an
            ' ArgumentNullException.
            If paramNombreFicheroFileInfo Is Nothing Then
                Throw New ArgumentNullException("fichero", "fichero es nothing.")
            End If
            ' Only emptiness is tested, and lowercasing does not change the length. For example,
            ' "LEEME" with no dot is rejected here, while "foto.qwerty" is accepted and only fails
            ' when a lookup runs. Because GetMimeTypes makes the same test, its own
            ' empty-extension branch cannot fire for a file held by an instance.
            If paramNombreFicheroFileInfo.Extension.ToLowerInvariant().Length = 0 Then
                Throw New ArgumentException("El nombre de fichero proporcionado " & System.Environment.NewLine & _
                                            "[" & paramNombreFicheroFileInfo.FullName & "]," & System.Environment.NewLine & _
                                            "no tiene ninguna extension" & System.Environment.NewLine & _
                                            "y (por lo tanto), no se puede calcular el tipo Mime que le puede corresponder", "fichero")
            Else
                ' The field is assigned only on this success path, so a constructed instance
                ' always starts with a usable file; the caller's FileInfo reference is kept as
                ' passed.
                campoNombreFicheroFileInfo = paramNombreFicheroFileInfo
            End If
        End Sub

#End Region

#Region " Propiedades "

        ''' <summary>
        ''' Returns the stored FileInfo without any check, so after Dispose it returns Nothing
        ''' rather than throwing.
        ''' </summary>
        Public ReadOnly Property Fichero() As System.IO.FileInfo
            Get
                Return campoNombreFicheroFileInfo
            End Get
        End Property

        Public ReadOnly Property Extension() As String
            Get
                ' Returns the extension in the file's own case with its leading dot, e.g. ".JPG"
                ' for "Foto.JPG", while the lookups use ".jpg". Compare case-insensitively if
                ' matching this value against table entries. After Dispose this line throws
                ' NullReferenceException.
                Return campoNombreFicheroFileInfo.Extension
            End Get
        End Property

        Public ReadOnly Property CadenaMime() As String
            Get
                Try
                    ' Recomputed on every read by a full table scan. After Dispose the field is
                    ' Nothing, so GetMimeType raises ArgumentNullException rather than
                    ' NullReferenceException.
                    Return GetMimeType(campoNombreFicheroFileInfo)
                Catch excepcion As Exception
                    ' A bare Throw rethrows the same exception with its original stack, so callers
                    ' still see ArgumentNullException or FormatException from the shared lookup,
                    ' unchanged.
                    Throw
                End Try
            End Get
        End Property

        ''' <summary>
        ''' Each read builds a new list from GetMimeTypes, so a caller may sort or edit it without
        ''' affecting later reads or other instances.
        ''' </summary>
        Public ReadOnly Property MimeTypes() As System.Collections.Generic.List(Of MimeTypeVO)
            Get
                Try
                    ' Gets the same exceptions as CadenaMime: FormatException for an extension
                    ' missing from the table, and ArgumentNullException after Dispose.
                    Return GetMimeTypes(campoNombreFicheroFileInfo)
                Catch excepcion As Exception
                    Throw
                End Try
            End Get
        End Property

        ''' <summary>
        ''' Generic binary type, offered for callers that want a fallback. GetMimeType and
        ''' GetMimeTypes do not use it; they throw for unknown extensions, so a fallback means
        ''' catching FormatException and reading this property.
        ''' </summary>
        Public Shared ReadOnly Property GetMimeTypeDefault() As String
            Get
                Return "application/octet-stream"
            End Get
        End Property

#End Region

#Region " Funciones miembro "

        ''' <summary>
        ''' Returns only the primary type for a file: the first table row whose extension matches.
        ''' For "pic.jpg" that is "image/jpeg", because that row comes before the "image/pjpeg" row
        ''' for ".jpg".
        ''' </summary>
        Friend Shared Function GetMimeType(ByVal fichero As System.IO.FileInfo) As String
            ' Checked here because this Shared function can be called directly, without the
            ' constructor's validation.
            If fichero Is Nothing Then
                Throw New ArgumentNullException("fichero", "El fichero ( el objeto System.IO.FileInfo) tiene un valor [Nothing].")
            End If
            ' Item(0) cannot go out of range, because GetMimeTypes throws instead of returning an
            ' empty list. Index 0 is the earliest matching row, e.g. "application/binhex" for
            ' ".hqx" ahead of four other .hqx types.
            Return GetMimeTypes(fichero).Item(0).CadenaMime
        End Function


        ''' <summary>
        ''' Matching is case-insensitive on the file side only: the file's extension is lowercased,
        ''' and table entries are compared as stored. Lowercasing is culture-invariant, so ".GIF"
        ''' gives ".gif" under any culture. An empty extension
        ''' throws ArgumentException. An extension absent from the table throws FormatException.
        ''' Otherwise the result has at least one entry.
        ''' </summary>
        Friend Shared Function GetMimeTypes(ByVal fichero As System.IO.FileInfo) As System.Collections.Generic.List(Of MimeTypeVO)
            ' Same guard as GetMimeType, repeated because this function is also Friend and
            ' callable on its own.
            If fichero Is Nothing Then
                Throw New ArgumentNullException("fichero", "El fichero ( el objeto System.IO.FileInfo) tiene un valor [Nothing].")
            End If
            ' FileInfo.Extension keeps only the last dotted segment, with its dot: "datos.tar.gz"
            ' gives ".gz". That then matches application/x-compressed and application/x-gzip, in
            ' that order. Invariant lowercasing turns ".GIF" into ".gif" under any culture.
            Dim ext As String = fichero.Extension.ToLowerInvariant()

            ' Reached only for direct Shared calls with a file such as "LEEME"; instances are
            ' already filtered by the constructor.
            If ext.Length = 0 Then
                Throw New ArgumentException("El nombre de fichero proporcionado " & System.Environment.NewLine & _
                                            "[" & fichero.FullName & "]," & System.Environment.NewLine & _
                                            "no tiene ninguna extension" & System.Environment.NewLine & _
                                            "y (por lo tanto), no se puede calcular el tipo Mime que le puede corresponder", "fichero")
            End If
            ' Filled in table order. The function returns it only when it holds at least one
            ' entry.
            Dim listaMimeType As New System.Collections.Generic.List(Of MimeTypeVO)
            ' Starts False and becomes True on the first match. It is equivalent to
            ' listaMimeType.Count > 0 after the loop.
            Dim encontrado As Boolean
            Dim i As Integer = 0

            ' Walks dimension 0, the rows, from first to last with no early exit, so every row for
            ' the extension is collected. For ".mid" that gives six entries: application/x-midi,
            ' audio/midi, audio/x-mid, audio/x-midi, music/crescendo and x-music/x-midi.
            For i = _matrizMimes.GetLowerBound(0) To _matrizMimes.GetUpperBound(0)
                ' Exact comparison of the stored extension with the lowercased one, so the table's
                ' lowercase storage is what makes the match case-insensitive on the file side.
                If _matrizMimes(i, 1) = ext Then
                    ' MimeTypeVO is built with the extension first and the type second, the same
                    ' argument order GetExtensionAsignada uses. GetMimeType reads the type back
                    ' through its CadenaMime member.
                    listaMimeType.Add(New MimeTypeVO(_matrizMimes(i, 1), _matrizMimes(i, 0)))
                    encontrado = True
                End If
            Next i

            ' An unmatched extension is an error here, not an empty list. Callers of CadenaMime,
            ' MimeTypes and GetMimeType must be ready for FormatException.
            If Not encontrado Then
                ' The message points callers to another routine as an alternative; this class
                ' offers no fallback of its own.
                Throw New FormatException("Nombre de fichero proporcionado " & System.Environment.NewLine & _
                                          "[" & fichero.FullName & "]," & System.Environment.NewLine & _
                                          "La extensión [" & ext & "] no figura en el listado de extensiones disponibles," & System.Environment.NewLine & _
                                          "y (por lo tanto), no se puede calcular el tipo Mime que le puede corresponder" & System.Environment.NewLine & _
                                          "puedes usar la función [GetTipoRegistradoPorWindows] para obtener una pseudo cadena " & System.Environment.NewLine & _
                                          "mime en función del tipo de fichero registrado por Windows. " & System.Environment.NewLine & _
                                          "Por ejemplo: de un archivo con extension [.abc] devuelve la cadena mime [abc/file]")
            End If
            ' Contains one entry per matching row, duplicates of the type included, because no
            ' rows are merged.
            Return listaMimeType
        End Function

        ''' <summary>
        ''' Reverse lookup from a content type to every extension listed for it, in table order. For
        ''' example, "image/jpeg" gives ".jfif", ".jpe", ".jpeg" and ".jpg". Unlike GetMimeTypes, an
        ''' unknown type returns an empty list instead of throwing, so callers should test Count.
        ''' </summary>
        Friend Shared Function GetExtensionAsignada(ByVal cadenaMimeType As String) As System.Collections.Generic.List(Of MimeTypeVO)
            ' Nothing, "" and whitespace-only strings such as "   " are rejected before any
            ' trimming. A padded value such as " text/css " passes and is trimmed below.
            If String.IsNullOrWhiteSpace(cadenaMimeType) Then
                Throw New ArgumentException("La cadena que corresponde a un tipo Mime" & System.Environment.NewLine & _
                                            "no puede ser una cadena nula, vacía, o de espacios en blanco", "cadenaMimeType")
            End If
            ' The result stays empty when no row has the given type; that is not treated as an
            ' error.
            Dim listaMimeType As New System.Collections.Generic.List(Of MimeTypeVO)
            If String.IsNullOrWhiteSpace(cadenaMimeType) Then
                Return listaMimeType
            End If
            ' Lowercased and trimmed so that " Image/GIF " becomes "image/gif", which matches the
            ' one image/gif row and returns ".gif". Table types are stored lowercase, which this
            ' normalisation relies on.
            cadenaMimeType = cadenaMimeType.ToLower(CultureInfo.CurrentCulture).Trim()
            Dim i As Integer = 0

            ' Full scan with no early exit. A type listed many times, such as
            ' "application/octet-stream" with sixteen rows, yields all its extensions in row
            ' order.
            For i = _matrizMimes.GetLowerBound(0) To _matrizMimes.GetUpperBound(0)
                ' Exact comparison against column 0, the type. Parameters such as "text/plain;
                ' charset=utf-8" are not stripped, so that input matches no row.
                If _matrizMimes(i, 0) = cadenaMimeType Then
                    ' The extension goes first and the type second, matching the order
                    ' GetMimeTypes uses. Each entry therefore carries the normalised type that
                    ' matched.
                    listaMimeType.Add(New MimeTypeVO(_matrizMimes(i, 1), _matrizMimes(i, 0)))

                End If

            Next i
            ' May be empty. No exception signals an unknown type here.
            Return listaMimeType
        End Function

#End Region

#Region "Implementación de IDisposable"

        ''' <summary>
        ''' Becomes True after the first Dispose. Check it before reading Extension, CadenaMime or
        ''' MimeTypes, which fail once the file reference is cleared.
        ''' </summary>
        Public ReadOnly Property IsDisposed() As Boolean
            Get
                Return _disposedValue
            End Get
        End Property

        ''' <summary>
        ''' Overridable so a derived class can release its own members and then call this base
        ''' version. In this class, only the public Dispose calls it, with disposing True.
        ''' </summary>
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)

            ' Makes repeated Dispose calls harmless: the flag is set before any cleanup, so a
            ' second call skips everything.
            If Not _disposedValue Then
                _disposedValue = True
                ' Managed references are only cleared when called from the public Dispose
                ' (disposing True). The False path, used by finalizer-style callers, leaves the
                ' field alone.
                If disposing Then
                    If Not campoNombreFicheroFileInfo Is Nothing Then
                        ' Clearing the FileInfo is the only cleanup. After this, Fichero returns
                        ' Nothing, Extension throws NullReferenceException and the lookup
                        ' properties throw ArgumentNullException.
                        campoNombreFicheroFileInfo = Nothing
                    End If
                End If
            End If
        End Sub

        ' Visual Basic agrega este código para implementar correctamente el patrón descartable.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Passes True so the managed file reference is released and the disposed flag is set.
            Dispose(True)
            ' Follows the standard dispose pattern, so a derived class that adds a finalizer does
            ' not have it run again after an explicit Dispose.
            GC.SuppressFinalize(Me)
        End Sub

#End Region

    End Class
End Namespace
