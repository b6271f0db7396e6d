/* Stand-in for Windows' shlwapi.dll, which is not to be had here: AssocIsDangerous alone, built as
   libshlwapi.so, where Mono looks when the program calls shlwapi.dll. It says whether files of the given
   type (".js") are dangerous to open, from the types that Windows treats as unsafe to open. Mono passes
   the program's Declare Unicode string as NUL-terminated 8-bit text. */
#include <strings.h>

static const char *const dangerous_types[] = {
	".ade", ".adp", ".app", ".appref-ms", ".application", ".bas", ".bat", ".chm", ".cmd", ".com", ".cpl",
	".crt", ".exe", ".gadget", ".hlp", ".hta", ".inf", ".ins", ".isp", ".jar", ".js", ".jse", ".lnk",
	".mde", ".msc", ".msi", ".msp", ".mst", ".pif", ".ps1", ".psm1", ".reg", ".scf", ".scr", ".sct",
	".shb", ".shs", ".url", ".vb", ".vbe", ".vbs", ".ws", ".wsc", ".wsf", ".wsh", 0
};

int AssocIsDangerous(const char *assoc)
{
	for (const char *const *type = dangerous_types; *type; type++)
		if (strcasecmp(assoc, *type) == 0)
			return 1;
	return 0;
}
