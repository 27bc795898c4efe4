Option Explicit On

''' <summary>
''' Two-way lookup between named HTML entities and decimal numeric references, both written in
''' full with the ampersand and semicolon, e.g. "&amp;eacute;" and "&amp;#233;". Each instance
''' builds its own tables in the constructor.
''' </summary>
Public Class SpecialChars

    ''' <summary>
    ''' The Chars collections are keyed by numeric reference and hold the entity name. The Nums
    ''' collections are keyed by entity name and hold the numeric reference. Collection keys
    ''' compare without regard to letter case, so "&amp;Agrave;" and "&amp;agrave;" cannot share
    ''' one collection; set 2 holds the other member of each such pair.
    ''' </summary>
    Private mcolChars1 As Collection
    Private mcolChars2 As Collection
    Private mcolNums1 As Collection
    Private mcolNums2 As Collection

    ''' <summary>
    ''' Converts an entity name to its numeric reference, or returns String.Empty for a name in
    ''' neither set. The key lookups ignore case, so a name without a case twin matches in any
    ''' case, e.g. "&amp;COPY;" gives "&amp;#169;". Only twin pairs are told apart, by the
    ''' exact-case check below.
    ''' </summary>
    Public Function GetNumCode(ByVal vstrCharCode As String) As String

        'converts to character codes to numerical codes

        On Error Resume Next

        Dim strNum1 As String
        Dim strNum2 As String
        Dim strChar1 As String
        Dim strChar2 As String

        ' On Error Resume Next skips any assignment whose lookup throws for a missing key,
        ' leaving the value set here. String.Empty is what marks "not found" in the tests
        ' below.
        strNum1 = String.Empty
        strNum2 = String.Empty
        strChar1 = String.Empty
        strChar2 = String.Empty

        'get the first possible numerical code
        strNum1 = CStr(mcolNums1(vstrCharCode))

        'get the second possible numerical code
        strNum2 = CStr(mcolNums2(vstrCharCode))

        ' Empty means the name has no entry in set 2 in any case, so the set 1 result, found
        ' or empty, is the answer.
        If strNum2.Length = 0 Then
            'if no second code, return the first possible code
            Return strNum1
        End If

        'get the character related to the first num code
        strChar1 = CStr(mcolChars1(strNum1))

        'get the character related to the second num code
        strChar2 = CStr(mcolChars2(strNum2))

        'if the second character related to the second num code
        'doesn`t comp with the char code, return the first num code
        If StrComp(vstrCharCode, strChar2, CompareMethod.Binary) <> 0 Then
            ' Worked case: "&Agrave;" finds "&#192;" in set 1 and, ignoring case, "&#224;" in
            ' set 2. The name stored for "&#224;" is "&agrave;", which differs in exact case,
            ' so "&#192;" is returned. "&agrave;" matches exactly and gets "&#224;".
            Return strNum1
        Else
            'if comp correct, return the second num code (it should be more correct)
            Return strNum2
        End If

    End Function

    ''' <summary>
    ''' Returns the entity name for a decimal reference such as "&amp;#233;", or String.Empty
    ''' when neither set holds it. Hexadecimal forms like "&amp;#xE9;" are not keys and also
    ''' give String.Empty.
    ''' </summary>
    Public Function GetCharCode(ByVal vstrNumCode As String) As String

        'convert num codes to char codes

        On Error Resume Next

        Dim strNum1 As String
        Dim strNum2 As String
        Dim strChar1 As String
        Dim strChar2 As String

        ' As in GetNumCode, String.Empty survives a failed lookup under On Error Resume Next
        ' and means "not found".
        strNum1 = String.Empty
        strNum2 = String.Empty
        strChar1 = String.Empty
        strChar2 = String.Empty

        strChar1 = CStr(mcolChars1(vstrNumCode))
        strChar2 = CStr(mcolChars2(vstrNumCode))

        ' A code found only in set 1 returns its name here. If it is in neither set, this
        ' returns String.Empty.
        If strChar2.Length = 0 Then
            'if not second char, return the first posible char
            Return strChar1
        End If

        strNum1 = CStr(mcolNums1(strChar1))
        strNum2 = CStr(mcolNums2(strChar2))

        ' AddCol2 stores each pair both ways, so mcolNums2 reads back the numeric code for
        ' strChar2. For example, "&#224;" gives "&agrave;", which gives "&#224;" again; this
        ' equals the input, so the set 2 name is returned.
        If StrComp(vstrNumCode, strNum2, CompareMethod.Binary) <> 0 Then
            Return strChar1
        Else
            Return strChar2
        End If

    End Function

    ''' <summary>
    ''' Collection.Add takes the item first and the key second. A key already present in that
    ''' collection, compared without case, makes Add throw. init has no error handling, so such
    ''' a clash stops the constructor.
    ''' </summary>
    Private Sub AddCol1(ByVal vstrNumCode As String, ByVal vstrCharCode As String)
        'adds a character to the first collection
        mcolNums1.Add(vstrNumCode, vstrCharCode)
        mcolChars1.Add(vstrCharCode, vstrNumCode)
    End Sub

    ''' <summary>
    ''' Names that differ from a set 1 name only by letter case must go here, e.g.
    ''' "&amp;agrave;" beside "&amp;Agrave;". It does not matter which twin goes in which set:
    ''' "&amp;prime;" is in set 1 and "&amp;Prime;" in set 2, and the exact-case check in
    ''' GetNumCode still picks the right one.
    ''' </summary>
    Private Sub AddCol2(ByVal vstrNumCode As String, ByVal vstrCharCode As String)
        'adds a character to the second collection
        mcolNums2.Add(vstrNumCode, vstrCharCode)
        mcolChars2.Add(vstrCharCode, vstrNumCode)
    End Sub

    Private Sub init()
        ' Fresh collections each time. init runs only from New, so the entries below are added
        ' once per instance.
        mcolChars1 = New Collection
        mcolChars2 = New Collection
        mcolNums1 = New Collection
        mcolNums2 = New Collection

        ' Decimal reference first, entity name second. The trailing comment shows the
        ' character and its description.
        AddCol1("&#160;", "&nbsp;") '	space	non-breaking space
        AddCol1("&#161;", "&iexcl;") '	¡	inverted exclamation mark
        AddCol1("&#162;", "&cent;") '	¢	cent
        AddCol1("&#163;", "&pound;") '	£	pound
        AddCol1("&#164;", "&curren;") '	¤	currency
        AddCol1("&#165;", "&yen;") '	¥	yen
        AddCol1("&#166;", "&brvbar;") '	¦	broken vertical bar
        AddCol1("&#167;", "&sect;") '	§	section
        AddCol1("&#168;", "&uml;") '	¨	spacing diaeresis
        AddCol1("&#169;", "&copy;") '	©	copyright
        AddCol1("&#170;", "&ordf;") '	ª	feminine ordinal indicator
        AddCol1("&#171;", "&laquo;") '	«	angle quotation mark (left)
        AddCol1("&#172;", "&not;") '	¬	negation
        AddCol1("&#173;", "&shy;") '	­	soft hyphen
        AddCol1("&#174;", "&reg;") '	®	registered trademark
        AddCol1("&#175;", "&macr;") '	¯	spacing macron
        AddCol1("&#176;", "&deg;") '	°	degree
        AddCol1("&#177;", "&plusmn;") '	±	plus-or-minus
        AddCol1("&#178;", "&sup2;") '	²	superscript 2
        AddCol1("&#179;", "&sup3;") '	³	superscript 3
        AddCol1("&#180;", "&acute;") '	´	spacing acute
        AddCol1("&#181;", "&micro;") '	µ	micro
        AddCol1("&#182;", "&para;") '	¶	paragraph
        AddCol1("&#183;", "&middot;") '	·	middle dot
        AddCol1("&#184;", "&cedil;") '	¸	spacing cedilla
        AddCol1("&#185;", "&sup1;") '	¹	superscript 1
        AddCol1("&#186;", "&ordm;") '	º	masculine ordinal indicator
        AddCol1("&#187;", "&raquo;") '	»	angle quotation mark (right)
        AddCol1("&#188;", "&frac14;") '	¼	fraction 1/4
        AddCol1("&#189;", "&frac12;") '	½	fraction 1/2
        AddCol1("&#190;", "&frac34;") '	¾	fraction 3/4
        AddCol1("&#191;", "&iquest;") '	¿	inverted question mark
        AddCol1("&#192;", "&Agrave;") '	À	capital a, grave accent
        AddCol1("&#193;", "&Aacute;") '	Á	capital a, acute accent
        AddCol1("&#194;", "&Acirc;") '	Â	capital a, circumflex accent
        AddCol1("&#195;", "&Atilde;") '	Ã	capital a, tilde
        AddCol1("&#196;", "&Auml;") '	Ä	capital a, umlaut mark
        AddCol1("&#197;", "&Aring;") '	Å	capital a, ring
        AddCol1("&#198;", "&AElig;") '	Æ	capital ae
        AddCol1("&#199;", "&Ccedil;") '	Ç	capital c, cedilla
        AddCol1("&#200;", "&Egrave;") '	È	capital e, grave accent
        AddCol1("&#201;", "&Eacute;") '	É	capital e, acute accent
        AddCol1("&#202;", "&Ecirc;") '	Ê	capital e, circumflex accent
        AddCol1("&#203;", "&Euml;") '	Ë	capital e, umlaut mark
        AddCol1("&#204;", "&Igrave;") '	Ì	capital i, grave accent
        AddCol1("&#205;", "&Iacute;") '	Í	capital i, acute accent
        AddCol1("&#206;", "&Icirc;") '	Î	capital i, circumflex accent
        AddCol1("&#207;", "&Iuml;") '	Ï	capital i, umlaut mark
        AddCol1("&#208;", "&ETH;") '	Ð	capital eth, Icelandic
        AddCol1("&#209;", "&Ntilde;") '	Ñ	capital n, tilde
        AddCol1("&#210;", "&Ograve;") '	Ò	capital o, grave accent
        AddCol1("&#211;", "&Oacute;") '	Ó	capital o, acute accent
        AddCol1("&#212;", "&Ocirc;") '	Ô	capital o, circumflex accent
        AddCol1("&#213;", "&Otilde;") '	Õ	capital o, tilde
        AddCol1("&#214;", "&Ouml;") '	Ö	capital o, umlaut mark
        AddCol1("&#215;", "&times;") '	×	multiplication
        AddCol1("&#216;", "&Oslash;") '	Ø	capital o, slash
        AddCol1("&#217;", "&Ugrave;") '	Ù	capital u, grave accent
        AddCol1("&#218;", "&Uacute;") '	Ú	capital u, acute accent
        AddCol1("&#219;", "&Ucirc;") '	Û	capital u, circumflex accent
        AddCol1("&#220;", "&Uuml;") '	Ü	capital u, umlaut mark
        AddCol1("&#221;", "&Yacute;") '	Ý	capital y, acute accent
        AddCol1("&#222;", "&THORN;") '	Þ	capital THORN, Icelandic
        AddCol1("&#223;", "&szlig;") '	ß	small sharp s, German
        AddCol2("&#224;", "&agrave;") '	à	small a, grave accent
        AddCol2("&#225;", "&aacute;") '	á	small a, acute accent
        AddCol2("&#226;", "&acirc;") '	â	small a, circumflex accent
        AddCol2("&#227;", "&atilde;") '	ã	small a, tilde
        AddCol2("&#228;", "&auml;") '	ä	small a, umlaut mark
        AddCol2("&#229;", "&aring;") '	å	small a, ring
        AddCol2("&#230;", "&aelig;") '	æ	small ae
        AddCol2("&#231;", "&ccedil;") '	ç	small c, cedilla
        AddCol2("&#232;", "&egrave;") '	è	small e, grave accent
        AddCol2("&#233;", "&eacute;") '	é	small e, acute accent
        AddCol2("&#234;", "&ecirc;") '	ê	small e, circumflex accent
        AddCol2("&#235;", "&euml;") '	ë	small e, umlaut mark
        AddCol2("&#236;", "&igrave;") '	ì	small i, grave accent
        AddCol2("&#237;", "&iacute;") '	í	small i, acute accent
        AddCol2("&#238;", "&icirc;") '	î	small i, circumflex accent
        AddCol2("&#239;", "&iuml;") '	ï	small i, umlaut mark
        AddCol2("&#240;", "&eth;") '	ð	small eth, Icelandic
        AddCol2("&#241;", "&ntilde;") '	ñ	small n, tilde
        AddCol2("&#242;", "&ograve;") '	ò	small o, grave accent
        AddCol2("&#243;", "&oacute;") '	ó	small o, acute accent
        AddCol2("&#244;", "&ocirc;") '	ô	small o, circumflex accent
        AddCol2("&#245;", "&otilde;") '	õ	small o, tilde
        AddCol2("&#246;", "&ouml;") '	ö	small o, umlaut mark
        AddCol1("&#247;", "&divide;") '	÷	division
        AddCol2("&#248;", "&oslash;") '	ø	small o, slash
        AddCol2("&#249;", "&ugrave;") '	ù	small u, grave accent
        AddCol2("&#250;", "&uacute;") '	ú	small u, acute accent
        AddCol2("&#251;", "&ucirc;") '	û	small u, circumflex accent
        AddCol2("&#252;", "&uuml;") '	ü	small u, umlaut mark
        AddCol2("&#253;", "&yacute;") '	ý	small y, acute accent
        AddCol2("&#254;", "&thorn;") '	þ	small thorn, Icelandic
        AddCol2("&#255;", "&yuml;") '	ÿ	small y, umlaut mark

        ' Lookups go by key only, so entries need not be in numeric order. They only need to
        ' avoid key clashes within their set.
        AddCol1("&#402;", "&fnof;") '	ƒ	latin small f with hook = function = florin
        AddCol1("&#913;", "&Alpha;") '	Α	greek capital letter alpha
        AddCol1("&#914;", "&Beta;") '	Β	greek capital letter beta
        AddCol1("&#915;", "&Gamma;") '	Γ	greek capital letter gamma
        AddCol1("&#916;", "&Delta;") '	Δ	greek capital letter delta
        AddCol1("&#917;", "&Epsilon;") '	Ε	greek capital letter epsilon
        AddCol1("&#918;", "&Zeta;") '	Ζ	greek capital letter zeta
        AddCol1("&#919;", "&Eta;") '	Η	greek capital letter eta
        AddCol1("&#920;", "&Theta;") '	Θ	greek capital letter theta
        AddCol1("&#921;", "&Iota;") '	Ι	greek capital letter iota
        AddCol1("&#922;", "&Kappa;") '	Κ	greek capital letter kappa
        AddCol1("&#923;", "&Lambda;") '	Λ	greek capital letter lambda
        AddCol1("&#924;", "&Mu;") '	Μ	greek capital letter mu
        AddCol1("&#925;", "&Nu;") '	Ν	greek capital letter nu
        AddCol1("&#926;", "&Xi;") '	Ξ	greek capital letter xi
        AddCol1("&#927;", "&Omicron;") '	Ο	greek capital letter omicron
        AddCol1("&#928;", "&Pi;") '	Π	greek capital letter pi
        AddCol1("&#929;", "&Rho;") '	Ρ	greek capital letter rho
        AddCol1("&#931;", "&Sigma;") '	Σ	greek capital letter sigma
        AddCol1("&#932;", "&Tau;") '	Τ	greek capital letter tau
        AddCol1("&#933;", "&Upsilon;") '	Υ	greek capital letter upsilon
        AddCol1("&#934;", "&Phi;") '	Φ	greek capital letter phi
        AddCol1("&#935;", "&Chi;") '	Χ	greek capital letter chi
        AddCol1("&#936;", "&Psi;") '	Ψ	greek capital letter psi
        AddCol1("&#937;", "&Omega;") '	Ω	greek capital letter omega
        AddCol2("&#945;", "&alpha;") '	α	greek small letter alpha
        AddCol2("&#946;", "&beta;") '	β	greek small letter beta
        AddCol2("&#947;", "&gamma;") '	γ	greek small letter gamma
        AddCol2("&#948;", "&delta;") '	δ	greek small letter delta
        AddCol2("&#949;", "&epsilon;") '	ε	greek small letter epsilon
        AddCol2("&#950;", "&zeta;") '	ζ	greek small letter zeta
        AddCol2("&#951;", "&eta;") '	η	greek small letter eta
        AddCol2("&#952;", "&theta;") '	θ	greek small letter theta
        AddCol2("&#953;", "&iota;") '	ι	greek small letter iota
        AddCol2("&#954;", "&kappa;") '	κ	greek small letter kappa
        AddCol2("&#955;", "&lambda;") '	λ	greek small letter lambda
        AddCol2("&#956;", "&mu;") '	μ	greek small letter mu
        AddCol2("&#957;", "&nu;") '	ν	greek small letter nu
        AddCol2("&#958;", "&xi;") '	ξ	greek small letter xi
        AddCol2("&#959;", "&omicron;") '	ο	greek small letter omicron
        AddCol2("&#960;", "&pi;") '	π	greek small letter pi
        AddCol2("&#961;", "&rho;") '	ρ	greek small letter rho
        AddCol1("&#962;", "&sigmaf;") '	ς	greek small letter final sigma
        AddCol2("&#963;", "&sigma;") '	σ	greek small letter sigma
        AddCol2("&#964;", "&tau;") '	τ	greek small letter tau
        AddCol2("&#965;", "&upsilon;") '	υ	greek small letter upsilon
        AddCol2("&#966;", "&phi;") '	φ	greek small letter phi
        AddCol2("&#967;", "&chi;") '	χ	greek small letter chi
        AddCol2("&#968;", "&psi;") '	ψ	greek small letter psi
        AddCol2("&#969;", "&omega;") '	ω	greek small letter omega
        AddCol1("&#977;", "&thetasym;") '	ϑ	greek small letter theta symbol
        AddCol1("&#978;", "&upsih;") '	ϒ	greek upsilon with hook symbol
        AddCol1("&#982;", "&piv;") '	ϖ	greek pi symbol
        AddCol1("&#8226;", "&bull;") '	•	bullet = black small circle
        AddCol1("&#8230;", "&hellip;") '	…	horizontal ellipsis = three dot leader
        AddCol1("&#8242;", "&prime;") '	′	prime = minutes = feet
        AddCol2("&#8243;", "&Prime;") '	″	double prime = seconds = inches
        AddCol1("&#8254;", "&oline;") '	‾	overline = spacing overscore
        AddCol1("&#8260;", "&frasl;") '	⁄	fraction slash
        AddCol1("&#8472;", "&weierp;") '	℘	script capital p = power set = Weierstrass p
        AddCol1("&#8465;", "&image;") '	ℑ	blackletter capital i = imaginary part
        AddCol1("&#8476;", "&real;") '	ℜ	blackletter capital r = real part symbol
        AddCol1("&#8482;", "&trade;") '	™	trade mark sign
        AddCol1("&#8501;", "&alefsym;") '	ℵ	alef symbol = first transfinite cardinal
        AddCol1("&#8592;", "&larr;") '	←	leftwards arrow
        AddCol1("&#8593;", "&uarr;") '	↑	upwards arrow
        AddCol1("&#8594;", "&rarr;") '	→	rightwards arrow
        AddCol1("&#8595;", "&darr;") '	↓	downwards arrow
        AddCol1("&#8596;", "&harr;") '	↔	left right arrow
        AddCol1("&#8629;", "&crarr;") '	↵	downwards arrow with corner leftwards = carriage return
        AddCol2("&#8656;", "&lArr;") '	⇐	leftwards double arrow
        AddCol2("&#8657;", "&uArr;") '	⇑	upwards double arrow
        AddCol2("&#8658;", "&rArr;") '	⇒	rightwards double arrow
        AddCol2("&#8659;", "&dArr;") '	⇓	downwards double arrow
        AddCol2("&#8660;", "&hArr;") '	⇔	left right double arrow
        AddCol1("&#8704;", "&forall;") '	∀	for all
        AddCol1("&#8706;", "&part;") '	∂	partial differential
        AddCol1("&#8707;", "&exist;") '	∃	there exists
        AddCol1("&#8709;", "&empty;") '	∅	empty set = null set
        AddCol1("&#8711;", "&nabla;") '	∇	nabla = backward difference
        AddCol1("&#8712;", "&isin;") '	∈	element of
        AddCol1("&#8713;", "&notin;") '	∉	not an element of
        AddCol1("&#8715;", "&ni;") '	∋	contains as member
        AddCol1("&#8719;", "&prod;") '	∏	n-ary product = product sign
        AddCol1("&#8721;", "&sum;") '	∑	n-ary summation
        AddCol1("&#8722;", "&minus;") '	−	minus sign
        AddCol1("&#8727;", "&lowast;") '	∗	asterisk operator
        AddCol1("&#8730;", "&radic;") '	√	square root = radical sign
        AddCol1("&#8733;", "&prop;") '	∝	proportional to
        AddCol1("&#8734;", "&infin;") '	∞	infinity
        AddCol1("&#8736;", "&ang;") '	∠	angle
        AddCol1("&#8743;", "&and;") '	∧	logical and = wedge
        AddCol1("&#8744;", "&or;") '	∨	logical or = vee
        AddCol1("&#8745;", "&cap;") '	∩	intersection = cap
        AddCol1("&#8746;", "&cup;") '	∪	union = cup
        AddCol1("&#8747;", "&int;") '	∫	integral
        AddCol1("&#8756;", "&there4;") '	∴	therefore
        AddCol1("&#8764;", "&sim;") '	∼	tilde operator = varies with = similar to
        AddCol1("&#8773;", "&cong;") '	≅	approximately equal to
        AddCol1("&#8776;", "&asymp;") '	≈	almost equal to = asymptotic to
        AddCol1("&#8800;", "&ne;") '	≠	not equal to
        AddCol1("&#8801;", "&equiv;") '	≡	identical to
        AddCol1("&#8804;", "&le;") '	≤	less-than or equal to
        AddCol1("&#8805;", "&ge;") '	≥	greater-than or equal to
        AddCol1("&#8834;", "&sub;") '	⊂	subset of
        AddCol1("&#8835;", "&sup;") '	⊃	superset of
        AddCol1("&#8836;", "&nsub;") '	⊄	not a subset of
        AddCol1("&#8838;", "&sube;") '	⊆	subset of or equal to
        AddCol1("&#8839;", "&supe;") '	⊇	superset of or equal to
        AddCol1("&#8853;", "&oplus;") '	⊕	circled plus = direct sum
        AddCol1("&#8855;", "&otimes;") '	⊗	circled times = vector product
        AddCol1("&#8869;", "&perp;") '	⊥	up tack = orthogonal to = perpendicular
        AddCol1("&#8901;", "&sdot;") '	⋅	dot operator
        AddCol1("&#8968;", "&lceil;") '	⌈	left ceiling
        AddCol1("&#8969;", "&rceil;") '	⌉	right ceiling
        AddCol1("&#8970;", "&lfloor;") '	⌊	left floor
        AddCol1("&#8971;", "&rfloor;") '	⌋	right floor
        AddCol1("&#9001;", "&lang;") '	〈	left-pointing angle bracket = bra 
        AddCol1("&#9002;", "&rang;") '	〉	right-pointing angle bracket = ket 

        AddCol1("&#9674;", "&loz;") '	◊	lozenge 
        AddCol1("&#9824;", "&spades;") '	♠	black spade suit 
        AddCol1("&#9827;", "&clubs;") '	♣	black club suit = shamrock 
        AddCol1("&#9829;", "&hearts;") '	♥	black heart suit = valentine 
        AddCol1("&#9830;", "&diams;") '	♦	black diamond suit 
        ' The markup characters are included too, so "&amp;" converts to "&#38;" and back like
        ' any other entry.
        AddCol1("&#34;", "&quot;") '	"	quotation mark = APL quote 
        AddCol1("&#38;", "&amp;") '	&	ampersand 
        AddCol1("&#60;", "&lt;") '	<	less-than 
        AddCol1("&#62;", "&gt;") '	>	greater-than 
        AddCol1("&#338;", "&OElig;") '	Œ	latin capital ligature OE
        AddCol2("&#339;", "&oelig;") '	œ	latin small ligature oe
        AddCol1("&#352;", "&Scaron;") '	Š	latin capital letter S with caron
        AddCol2("&#353;", "&scaron;") '	š	latin small letter s with caron
        AddCol1("&#376;", "&Yuml;") '	Ÿ	latin capital letter Y with diaeresis

        AddCol1("&#710;", "&circ;") '	ˆ	modifier letter circumflex accent
        AddCol1("&#732;", "&tilde;") '	˜	small tilde

        AddCol1("&#8194;", "&ensp;") '	 	en space
        AddCol1("&#8195;", "&emsp;") '	 	em space
        AddCol1("&#8201;", "&thinsp;") '	 	thin space
        AddCol1("&#8204;", "&zwnj;") '	 	zero width non-joiner
        AddCol1("&#8205;", "&zwj;") '	 	zero width joiner
        AddCol1("&#8206;", "&lrm;") '	 	left-to-right mark
        AddCol1("&#8207;", "&rlm;") '	 	right-to-left mark
        AddCol1("&#8211;", "&ndash;") '	–	en dash
        AddCol1("&#8212;", "&mdash;") '	—	em dash
        AddCol1("&#8216;", "&lsquo;") '	‘	left single quotation mark
        AddCol1("&#8217;", "&rsquo;") '	’	right single quotation mark
        AddCol1("&#8218;", "&sbquo;") '	‚	single low-9 quotation mark
        AddCol1("&#8220;", "&ldquo;") '	“	left double quotation mark
        AddCol1("&#8221;", "&rdquo;") '	”	right double quotation mark
        AddCol1("&#8222;", "&bdquo;") '	„	double low-9 quotation mark
        AddCol1("&#8224;", "&dagger;") '	†	dagger
        AddCol2("&#8225;", "&Dagger;") '	‡	double dagger
        AddCol1("&#8240;", "&permil;") '	‰	per mille sign
        AddCol1("&#8249;", "&lsaquo;") '	‹	single left-pointing angle quotation mark
        AddCol1("&#8250;", "&rsaquo;") '	›	single right-pointing angle quotation mark
    End Sub

    ''' <summary>
    ''' Every new instance rebuilds all four collections; nothing is shared between instances.
    ''' </summary>
    Public Sub New()
        init()
    End Sub

End Class
