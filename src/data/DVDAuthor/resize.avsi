# DivXResize: redimensiona para a largura do DVD, mantendo a forma da imagem no ecra
# widescreen 1 = DVD 16:9, 0 = DVD 4:3; margem = pixels livres em cima e em baixo
function DivXResize(clip c, int width, int height, int margem, string resizer, int widescreen)
{
  dar = (widescreen == 1) ? 16.0 / 9.0 : 4.0 / 3.0
  h = Round(height * dar * c.Height / c.Width / 4.0) * 4
  h = (h > height - 2 * margem) ? height - 2 * margem : h
  return Apply(resizer, c, width, h)
}

# DivXBorders: barras pretas ate a altura do DVD; overscan = blocos de 8 pixels pretos nas bordas
function DivXBorders(clip c, int height, int overscan)
{
  topo = (height - c.Height) / 4 * 2
  c = c.AddBorders(0, topo, 0, height - c.Height - topo)
  o = overscan * 8
  return (o > 0) ? c.Crop(o, o, -o, -o).AddBorders(o, o, o, o) : c
}
