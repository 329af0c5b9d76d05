/* Stand-in for the Windows SHLWAPI's two colour functions, ColorRGBToHLS and
 * ColorHLSToRGB, built into libSHLWAPI.so by shlwapi.targets so that Mono can
 * answer <DllImport("SHLWAPI")>. Hue, luminance and saturation are 0..240;
 * a COLORREF is 0x00BBGGRR. */

#define HLSMAX 240
#define RGBMAX 255
#define UNDEFINED_HUE (HLSMAX * 2 / 3)

void ColorRGBToHLS(unsigned int rgb, unsigned short *h, unsigned short *l, unsigned short *s)
{
    int r = rgb & 0xFF, g = (rgb >> 8) & 0xFF, b = (rgb >> 16) & 0xFF;
    int mx = r > g ? (r > b ? r : b) : (g > b ? g : b);
    int mn = r < g ? (r < b ? r : b) : (g < b ? g : b);
    int sum = mx + mn, d = mx - mn, hue, lum, sat;

    lum = (sum * HLSMAX + RGBMAX) / (2 * RGBMAX);
    if (d == 0) {
        hue = UNDEFINED_HUE;
        sat = 0;
    } else {
        int den = lum <= HLSMAX / 2 ? sum : 2 * RGBMAX - sum;
        int rd = ((mx - r) * (HLSMAX / 6) + d / 2) / d;
        int gd = ((mx - g) * (HLSMAX / 6) + d / 2) / d;
        int bd = ((mx - b) * (HLSMAX / 6) + d / 2) / d;
        sat = (d * HLSMAX + den / 2) / den;
        if (r == mx)      hue = bd - gd;
        else if (g == mx) hue = HLSMAX / 3 + rd - bd;
        else              hue = 2 * HLSMAX / 3 + gd - rd;
        if (hue < 0) hue += HLSMAX;
        if (hue >= HLSMAX) hue -= HLSMAX;
    }
    if (h) *h = (unsigned short)hue;
    if (l) *l = (unsigned short)lum;
    if (s) *s = (unsigned short)sat;
}

/* One channel from the two magnitudes m1 <= m2 and a hue. */
static int hue_to_channel(int m1, int m2, int hue)
{
    int v;
    hue = ((hue % HLSMAX) + HLSMAX) % HLSMAX;
    if (hue < HLSMAX / 6)          v = m1 + ((m2 - m1) * hue + HLSMAX / 12) / (HLSMAX / 6);
    else if (hue < HLSMAX / 2)     v = m2;
    else if (hue < HLSMAX * 2 / 3) v = m1 + ((m2 - m1) * (HLSMAX * 2 / 3 - hue) + HLSMAX / 12) / (HLSMAX / 6);
    else                           v = m1;
    v = (v * RGBMAX + HLSMAX / 2) / HLSMAX;
    return v < 0 ? 0 : v > RGBMAX ? RGBMAX : v;
}

unsigned int ColorHLSToRGB(unsigned short h, unsigned short l, unsigned short s)
{
    int r, g, b, m1, m2;
    if (s == 0) {
        r = g = b = (l * RGBMAX + HLSMAX / 2) / HLSMAX;
        if (r > RGBMAX) r = g = b = RGBMAX;
    } else {
        m2 = l <= HLSMAX / 2 ? (l * (HLSMAX + s) + HLSMAX / 2) / HLSMAX
                             : l + s - (l * s + HLSMAX / 2) / HLSMAX;
        m1 = 2 * l - m2;
        r = hue_to_channel(m1, m2, h + HLSMAX / 3);
        g = hue_to_channel(m1, m2, h);
        b = hue_to_channel(m1, m2, h - HLSMAX / 3);
    }
    return (unsigned int)r | ((unsigned int)g << 8) | ((unsigned int)b << 16);
}
