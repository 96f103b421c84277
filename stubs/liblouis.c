/* Stand-in for liblouis.dll, the 16-bit widechar liblouis that src/NativeMethods.vb declares.
 * It widens the UTF-16 text to 32 bits, maps the older mode values to Debian's and hands each
 * call on to Debian's liblouis20 (liblouis.so.20), then narrows the output back to 16 bits.
 * Build: gcc -shared -fPIC -o stubs/liblouis.dll.so stubs/liblouis.c -ldl */
#include <dlfcn.h>
#include <stdlib.h>

typedef unsigned short wide16;
typedef unsigned int wide32;

static void *louis(const char *name) {
	static void *library;
	if (!library) library = dlopen("liblouis.so.20", RTLD_NOW);
	return library ? dlsym(library, name) : NULL;
}

/* ucBrl is 128 here and 64 in Debian's; otherTrans (64) is gone there. */
static int debianMode(int mode) {
	return (mode & ~(64 | 128)) | (mode & 128 ? 64 : 0);
}

static wide32 *widen(const wide16 *text, int length) {
	wide32 *wide = calloc(length + 1, sizeof(wide32));
	for (int i = 0; i < length; i++) wide[i] = text[i];
	return wide;
}

static void narrow(const wide32 *wide, wide16 *text, int length) {
	for (int i = 0; i < length; i++) text[i] = (wide16)wide[i];
}

int lou_translateString(const char *tableList, const wide16 *inbuf, int *inlen, wide16 *outbuf,
		int *outlen, unsigned short *typeform, char *spacing, int mode) {
	int (*translate)(const char *, const wide32 *, int *, wide32 *, int *, unsigned short *,
			char *, int) = louis("lou_translateString");
	wide32 *in = widen(inbuf, *inlen), *out = calloc(*outlen + 1, sizeof(wide32));
	int result = translate ? translate(tableList, in, inlen, out, outlen, typeform, spacing,
			debianMode(mode)) : 0;
	if (result) narrow(out, outbuf, *outlen);
	free(in);
	free(out);
	return result;
}

static int convert(const char *function, const char *tableList, const wide16 *inbuf,
		wide16 *outbuf, int length, int mode) {
	int (*call)(const char *, const wide32 *, wide32 *, int, int) = louis(function);
	wide32 *in = widen(inbuf, length), *out = calloc(length + 1, sizeof(wide32));
	int result = call ? call(tableList, in, out, length, debianMode(mode)) : 0;
	if (result) narrow(out, outbuf, length);
	free(in);
	free(out);
	return result;
}

int lou_dotsToChar(const char *tableList, wide16 *inbuf, wide16 *outbuf, int length, int mode) {
	return convert("lou_dotsToChar", tableList, inbuf, outbuf, length, mode);
}

int lou_charToDots(const char *tableList, const wide16 *inbuf, wide16 *outbuf, int length,
		int mode) {
	return convert("lou_charToDots", tableList, inbuf, outbuf, length, mode);
}

int lou_hyphenate(const char *tableList, const wide16 *inbuf, int inlen, char *hyphens, int mode) {
	int (*hyphenate)(const char *, const wide32 *, int, char *, int) = louis("lou_hyphenate");
	wide32 *in = widen(inbuf, inlen);
	int result = hyphenate ? hyphenate(tableList, in, inlen, hyphens, debianMode(mode)) : 0;
	free(in);
	return result;
}
