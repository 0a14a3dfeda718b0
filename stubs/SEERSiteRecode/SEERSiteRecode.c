/*
 * Stand-in for the native SEER site recode library SEERSiteRecode.dll (the one entry point that
 * 020_AbstractPlusInterOp/src/Recodes.vb declares). It reads the table SEERSiteRecode.txt beside
 * this library: rows of the public SEER site recode (ICD-O-3/WHO 2008) with their sub-aggregate and
 * aggregate groups, each for a range of primary sites and an including or excluding list of
 * histologies. The first row that matches the site and the histology (ICD-O-3, or ICD-O-2 when that
 * is blank) gives the three codes; none gives 99999. Strings come in as the in-place buffers of
 * VB's ByVal String; the five-character results are written null-terminated when there is room.
 */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>

typedef struct { char recode[6], subagg[6], agg[6]; char *sites, *hists; } Rule;

static int loaded, nrules;
static Rule *rules;

static void load(void)
{
    Dl_info info;
    char path[4096], line[2048];
    FILE *fp;
    if (loaded) return;
    loaded = 1;
    if (!dladdr((void *)load, &info) || !info.dli_fname) return;
    snprintf(path, sizeof path, "%s", info.dli_fname);
    char *slash = strrchr(path, '/');
    if (slash) strcpy(slash + 1, "SEERSiteRecode.txt"); else strcpy(path, "SEERSiteRecode.txt");
    if (!(fp = fopen(path, "r"))) return;
    while (fgets(line, sizeof line, fp)) {
        char *f[6], *p = line;
        int n = 0;
        line[strcspn(line, "\r\n")] = 0;
        if (!line[0] || line[0] == '#') continue;
        f[n++] = p;
        while (n < 6 && (p = strchr(p, '|'))) { *p++ = 0; f[n++] = p; }
        if (n < 5) continue;
        rules = realloc(rules, (nrules + 1) * sizeof(Rule));
        snprintf(rules[nrules].recode, 6, "%s", f[0]);
        snprintf(rules[nrules].subagg, 6, "%s", f[1]);
        snprintf(rules[nrules].agg, 6, "%s", f[2]);
        rules[nrules].sites = strdup(f[3]);
        rules[nrules].hists = strdup(f[4]);
        nrules++;
    }
    fclose(fp);
}

/* Is code inside a list of codes and ranges like "C180-C189,C260"? "*" is every code. */
static int in_list(const char *list, const char *code)
{
    char buf[1024], *tok, *save;
    size_t len = strlen(code);
    if (!strcmp(list, "*")) return 1;
    if (!len) return 0;
    snprintf(buf, sizeof buf, "%s", list);
    for (tok = strtok_r(buf, ",", &save); tok; tok = strtok_r(NULL, ",", &save)) {
        char *dash = strchr(tok, '-');
        if (dash) {
            *dash = 0;
            if (strlen(tok) == len && strlen(dash + 1) == len &&
                strcasecmp(code, tok) >= 0 && strcasecmp(code, dash + 1) <= 0) return 1;
        } else if (!strcasecmp(tok, code)) return 1;
    }
    return 0;
}

/* A histology list is "*", a list of included codes, or "!" and a list of excluded ones. */
static int hist_matches(const char *list, const char *hist)
{
    if (list[0] == '!') return !in_list(list + 1, hist);
    return in_list(list, hist);
}

static void trim_copy(const char *src, char *out, int max)
{
    int j;
    while (src && *src == ' ') src++;
    snprintf(out, max, "%s", src ? src : "");
    for (j = (int)strlen(out); j > 0 && out[j - 1] == ' '; j--) out[j - 1] = 0;
}

static void put(char *buf, const char *text)
{
    /* The buffers are five characters; the text fills them and a null follows when it fits. */
    size_t room = strlen(buf), n = strlen(text);
    if (n > room) n = room;
    memcpy(buf, text, n);
    if (n < room) buf[n] = 0;
}

long SEERSiteRecode(char *recode, char *sub_aggregate, char *aggregate, char *site, char *histICDO2, char *histICDO3)
{
    char s[8], h[8];
    load();
    trim_copy(site, s, sizeof s);
    trim_copy(histICDO3, h, sizeof h);
    if (!h[0]) trim_copy(histICDO2, h, sizeof h);
    if (strlen(h) > 4) h[4] = 0;
    for (int i = 0; i < nrules; i++)
        if (in_list(rules[i].sites, s) && hist_matches(rules[i].hists, h)) {
            put(recode, rules[i].recode);
            put(sub_aggregate, rules[i].subagg);
            put(aggregate, rules[i].agg);
            return 0;
        }
    put(recode, "99999");
    put(sub_aggregate, "99999");
    put(aggregate, "99999");
    return 1;
}
