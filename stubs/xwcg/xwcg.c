/* Stand-in for the Windows library C:\xwcg\xwcg.dll, which can't be had here: the three functions
   that modDllImporter declares, worked out from their callers in cls_Helpers.
   Built by xWebConfigGenerator.csproj into bin/libxwcg.so; bin/xWebConfigGenerator.dll.config maps it. */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>

#define XWCG_STRING_MAX 255

/* Length of the path part of a "path=value" line. */
static size_t path_length(const char *line, size_t length)
{
	const char *equals = memchr(line, '=', length);
	return equals ? (size_t)(equals - line) : length;
}

/* Fills the template file (lines "path=value") with the '|'-separated "path=value" params: a param
   replaces the template line with its path, or is added at the end. Returns the byte count written
   into outBuf, -2 when that doesn't fit in inBufSize, -1 when the template can't be read or is empty. */
int xwcgCreateBuffer(const char *inTemplateFile, const char *inParamsStr, unsigned int inBufSize, char *outBuf)
{
	FILE *file = fopen(inTemplateFile, "rb");
	if (!file) return -1;
	size_t capacity = 4096, used = 0, read;
	char *text = malloc(capacity + 1);
	while ((read = fread(text + used, 1, capacity - used, file)) > 0) {
		used += read;
		if (used == capacity) text = realloc(text, (capacity *= 2) + 1);
	}
	fclose(file);
	text[used] = '\0';
	if (used == 0) { free(text); return -1; }

	size_t paramsLength = strlen(inParamsStr);
	char *params = strdup(inParamsStr);
	/* each param is used once: taken from this list when it replaces a template line */
	size_t count = 1;
	for (char *p = params; *p; p++) if (*p == '|') { *p = '\0'; count++; }
	char **param = malloc(count * sizeof *param);
	param[0] = params;
	for (size_t i = 1; i < count; i++) param[i] = param[i - 1] + strlen(param[i - 1]) + 1;

	char *result = malloc(used + paramsLength + 3);
	size_t length = 0;
	for (char *line = text; *line; ) {
		size_t lineLength = strcspn(line, "\r\n"), endLength = strspn(line + lineLength, "\r\n");
		size_t pathLength = path_length(line, lineLength);
		const char *value = line;
		size_t valueLength = lineLength;
		for (size_t i = 0; i < count; i++) {
			if (param[i] && path_length(param[i], strlen(param[i])) == pathLength && strncmp(param[i], line, pathLength) == 0) {
				value = param[i];
				valueLength = strlen(param[i]);
				param[i] = NULL;
				break;
			}
		}
		memcpy(result + length, value, valueLength);
		memcpy(result + length + valueLength, line + lineLength, endLength);
		length += valueLength + endLength;
		line += lineLength + endLength;
	}
	for (size_t i = 0; i < count; i++) {
		if (!param[i] || !*param[i]) continue;
		if (length > 0 && result[length - 1] != '\n') result[length++] = '\n';
		length += sprintf(result + length, "%s\n", param[i]);
	}
	int written = length <= inBufSize ? (int)length : -2;
	if (written > 0) memcpy(outBuf, result, length);
	free(result);
	free(param);
	free(params);
	free(text);
	return written;
}

/* The salt, repeated, XORed into the text; the encrypted form is hex, so it is safe in a URL query. */
static unsigned char salted(const char *salt, size_t i, unsigned char c)
{
	size_t saltLength = strlen(salt);
	return saltLength ? c ^ (unsigned char)salt[i % saltLength] : c;
}

/* Writes the encrypted text into the caller's 255-character buffer; false when it doesn't fit. */
int xwcgEncryptString(const char *inPlainStr, const char *inSaltStr, char **outEncryptedStr)
{
	size_t length = strlen(inPlainStr);
	if (length * 2 > XWCG_STRING_MAX) return 0;
	for (size_t i = 0; i < length; i++)
		sprintf(*outEncryptedStr + i * 2, "%02x", salted(inSaltStr, i, (unsigned char)inPlainStr[i]));
	(*outEncryptedStr)[length * 2] = '\0';
	return 1;
}

/* Reverses xwcgEncryptString; false when the text isn't such hex. */
int xwcgDecryptString(const char *inEncryptedStr, const char *inSaltStr, char **outDecryptedStr)
{
	size_t length = strlen(inEncryptedStr);
	if (length % 2 != 0 || length / 2 > XWCG_STRING_MAX || strspn(inEncryptedStr, "0123456789abcdefABCDEF") != length) return 0;
	for (size_t i = 0; i < length / 2; i++) {
		unsigned int c;
		sscanf(inEncryptedStr + i * 2, "%2x", &c);
		(*outDecryptedStr)[i] = (char)salted(inSaltStr, i, (unsigned char)c);
	}
	(*outDecryptedStr)[length / 2] = '\0';
	return 1;
}
